' Maps KeyGroupEntity to the KeyGroups table, with an identity KeyGroupID that the database
' assigns on insert. Rows in the Keys table hold a matching optional int KeyGroupID.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping
    Public Class KeyGroupEntityMap
        Inherits EntityTypeConfiguration(Of KeyGroupEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
        Public Sub New()

            ' Table
            Me.ToTable("KeyGroups")

            ' Primary Key
            Me.HasKey(Function(x) x.KeyGroupId)

            ' Columns
            Me.Property(Function(x) x.KeyGroupId).HasColumnName("KeyGroupID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' GroupName is optional and limited to 50 non-Unicode characters.
            Me.Property(Function(x) x.GroupName).HasColumnName("GroupName").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)

        End Sub

    End Class

End Namespace
