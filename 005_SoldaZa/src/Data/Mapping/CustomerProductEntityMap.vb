' Maps the link between a customer and a product onto the CustomerProducts table. It sets an int
' identity key, two required int references, optional version ids and an optional UpdatedBy text
' of up to 50 characters.
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
Public Class CustomerProductEntityMap
    Inherits EntityTypeConfiguration(Of CustomerProductEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
    Public Sub New()
        Me.ToTable("CustomerProducts")
        Me.HasKey(Function(x) x.Id)

        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.CustomerId).HasColumnName("CustomerID").IsRequired().HasColumnType("int")
        Me.Property(Function(x) x.ProductId).HasColumnName("ProductID").IsRequired().HasColumnType("int")
        ' IsOptional lets CurrentVersionID and ActualVersionId hold null, so a link row can be
        ' saved without either version being set.
        Me.Property(Function(x) x.CurrentVersionId).HasColumnName("CurrentVersionID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.UpdatedBy).HasColumnName("UpdatedBy").IsUnicode(False).HasColumnType("varchar").HasMaxLength(50).IsOptional
        Me.Property(Function(x) x.ActualVersionId).HasColumnName("ActualVersionId").IsOptional().HasColumnType("int")
    End Sub
End Class
End Namespace
