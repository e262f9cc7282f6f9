' Maps role-to-key links onto the RoleKeys table for Entity Framework 6, keyed by RoleKeyId. KeyId
' carries a 50-character limit, while RoleId receives only a column name.
Imports System.Diagnostics.CodeAnalysis
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

    Public Class RoleKeyEntityMap
        Inherits EntityTypeConfiguration(Of RoleKeyEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.RoleKeyId)

            ' Properties
            Me.Property(Function(t) t.KeyId).HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("RoleKeys")
            Me.Property(Function(t) t.RoleKeyId).HasColumnName("RoleKeyID")
            Me.Property(Function(t) t.RoleId).HasColumnName("RoleID")
            Me.Property(Function(t) t.KeyId).HasColumnName("KeyID")
        End Sub

    End Class
End Namespace
