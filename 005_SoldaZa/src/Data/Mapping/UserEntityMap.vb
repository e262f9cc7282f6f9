' Maps UserEntity onto the Users table, keyed by UserId, with length caps on its text properties
' and an explicit column name for each mapped property. The constructor does all the configuration
' through the inherited fluent API.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    ''' <summary>
    ''' Entity Framework Configuration model for <see cref="UserEntity"/> 
    ''' </summary>
    Public Class UserEntityMap
        Inherits EntityTypeConfiguration(Of UserEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.UserId)

            ' Properties
            Me.Property(Function(t) t.UserName).HasMaxLength(20)
            Me.Property(Function(t) t.FullName).HasMaxLength(70)
            ' Password is capped at 32 characters, so a longer value fails validation on save,
            ' while FullName allows 70 and Title 50.
            Me.Property(Function(t) t.Password).HasMaxLength(32)
            Me.Property(Function(t) t.Title).HasMaxLength(50)
            ' Passing Nothing removes the length limit, so EmailSignature is treated as unbounded
            ' rather than given a fixed maximum.
            Me.Property(Function(t) t.EmailSignature).HasMaxLength(Nothing)

            ' Table and Column Mappings
            Me.ToTable("Users")
            Me.Property(Function(t) t.UserId).HasColumnName("UserID")
            Me.Property(Function(t) t.UserName).HasColumnName("UserName")
            Me.Property(Function(t) t.FullName).HasColumnName("FullName")
            Me.Property(Function(t) t.Password).HasColumnName("Password")
            ' CashDrawerId and the properties after it get only a column name, with no length or
            ' required rule, so their nullability follows the entity's property types.
            Me.Property(Function(t) t.CashDrawerId).HasColumnName("CashDrawerID")
            Me.Property(Function(t) t.Active).HasColumnName("Active")
            Me.Property(Function(t) t.Internal).HasColumnName("Internal")
            Me.Property(Function(t) t.RequireReceiptLogin).HasColumnName("RequireReceiptLogin")
            Me.Property(Function(t) t.WorkflowEnabled).HasColumnName("WorkflowEnabled")
            Me.Property(Function(t) t.LockDeptFilter).HasColumnName("LockDeptFilter")
            Me.Property(Function(t) t.Title).HasColumnName("Title")
            Me.Property(Function(t) t.SystemUser).HasColumnName("SystemUser")
            Me.Property(Function(t) t.TrackPrinting).HasColumnName("TrackPrinting")
            Me.Property(Function(t) t.PublicPrinting).HasColumnName("PublicPrinting")
            Me.Property(Function(t) t.EmailSignature).HasColumnName("EmailSignature")
        End Sub

    End Class

End Namespace
