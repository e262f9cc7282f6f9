' Maps KeyEntity to the Keys table. The key is a varchar(50) string with
' DatabaseGeneratedOption.None, so each KeyID comes from the caller and must be unique and
' non-null.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping
    Public Class KeyEntityMap
        Inherits EntityTypeConfiguration(Of KeyEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
        Public Sub New()

            ' Table
            Me.ToTable("Keys")

            ' Primary Key
            Me.HasKey(Function(x) x.KeyId)

            ' Columns
            Me.Property(Function(x) x.KeyId).HasColumnName("KeyID").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50).HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
            ' KeyGroupID is a nullable int. This map configures no relationship from it to
            ' KeyGroupEntity.
            Me.Property(Function(x) x.KeyGroupId).HasColumnName("KeyGroupID").IsOptional.HasColumnType("int")
            Me.Property(Function(x) x.KeyName).HasColumnName("KeyName").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' Description allows up to 4096 non-Unicode characters.
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(4096)
            ' Warning is an optional bit, so it can hold true, false or null.
            Me.Property(Function(x) x.Warning).HasColumnName("Warning").IsOptional.HasColumnType("bit")

        End Sub

    End Class

End Namespace
