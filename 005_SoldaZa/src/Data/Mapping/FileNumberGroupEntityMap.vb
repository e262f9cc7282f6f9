' Configures how Entity Framework maps FileNumberGroupEntity onto the FileNumberGroups table: its
' key, column names, SQL types, nullability and length limits. The constructor only records these
' settings. They take effect once the map is added to a model builder's configurations.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums

Namespace Data.Mapping
    Public Class FileNumberGroupEntityMap
        Inherits EntityTypeConfiguration(Of FileNumberGroupEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(x) x.Id)

            ' Table & Column Mappings
            Me.ToTable("FileNumberGroups")
            ' Identity means the database assigns ID on insert, so an Id set before saving is not
            ' sent and is replaced by the generated value after SaveChanges.
            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' With varchar and IsUnicode(False) the text is stored as non-Unicode. EF validation
            ' rejects a Name longer than 150 characters at SaveChanges.
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
            Me.Property(Function(x) x.FieldLabel).HasColumnName("FieldLabel").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' AutoFileEnabled is the only required non-key column in this map; every other column
            ' is optional.
            Me.Property(Function(x) x.AutoFileEnabled).HasColumnName("AutoFileEnabled").IsRequired.HasColumnType("bit")
            Me.Property(Function(x) x.NextAvailFileNumber).HasColumnName("NextAvailFileNumber").IsOptional.HasColumnType("int")
            Me.Property(Function(x) x.ConditionalStatement).HasColumnName("ConditionalStatement").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)

        End Sub

    End Class

End Namespace
