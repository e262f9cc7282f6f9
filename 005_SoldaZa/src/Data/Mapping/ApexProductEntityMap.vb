' Maps the product entity onto the Products table for Entity Framework's code-first model by
' setting its key and the width of each text column. The constructor only records these rules, and
' EF applies them when it builds the context's model.
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
Public Class ApexProductEntityMap
    Inherits EntityTypeConfiguration(Of ApexProductEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
    Public Sub New()
        Me.ToTable("Products")
        Me.HasKey(Function(x) x.ProductID)

        ' Identity tells EF that the database assigns ProductID, so EF leaves it out of inserts
        ' and reads the generated value back after SaveChanges.
        Me.Property(Function(x) x.ProductID).HasColumnName("ProductID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.Name).HasColumnName("Name").IsUnicode(True).HasColumnType("varchar").HasMaxLength(50)
        Me.Property(Function(x) x.Description).HasColumnName("Description").IsUnicode(True).HasColumnType("varchar").HasMaxLength(1024).IsOptional
        Me.Property(Function(x) x.Key).HasColumnName("Key").IsUnicode(True).HasColumnType("varchar").HasMaxLength(100).IsOptional

    End Sub
End Class
End Namespace
