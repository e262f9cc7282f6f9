' Maps UserRoleEntity onto the UserRoles table, keyed by UserRoleId, pairing a UserId with a
' RoleId.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    ''' <summary>
    ''' Database mapping for the User - Roles Model
    ''' </summary>
    Public Class UserRoleEntityMap
        Inherits EntityTypeConfiguration(Of UserRoleEntity)

        <ExcludeFromCodeCoverage()>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.UserRoleId)

            ' Table and Column Mappings
            Me.ToTable("UserRoles")
            ' Only column names are set, and no relationship to users or roles is declared here.
            ' Each column differs from its property only in the capitalised ID suffix.
            Me.Property(Function(t) t.UserRoleId).HasColumnName("UserRoleID")
            Me.Property(Function(t) t.UserId).HasColumnName("UserID")
            Me.Property(Function(t) t.RoleId).HasColumnName("RoleID")
        End Sub

    End Class

End Namespace
