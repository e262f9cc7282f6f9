' Maps LicenseKeyEntity onto the LicenseKeys table, keyed by the KeyID column, with two
' length-capped text columns.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class LicenseKeyEntityMap
        Inherits EntityTypeConfiguration(Of LicenseKeyEntity)
        <ExcludeFromCodeCoverage()>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.KeyId)

            ' Properties
            Me.Property(Function(t) t.Key).HasMaxLength(120)
            ' ModuleKey allows at most two characters and is stored in a column named Module, so
            ' validation rejects a longer value when saving.
            Me.Property(Function(t) t.ModuleKey).HasMaxLength(2)


            ' Table & Column Mappings
            Me.ToTable("LicenseKeys")
            Me.Property(Function(t) t.KeyId).HasColumnName("KeyID")
            Me.Property(Function(t) t.Key).HasColumnName("Key")
            Me.Property(Function(t) t.ModuleKey).HasColumnName("Module")

        End Sub
    End Class
End Namespace
