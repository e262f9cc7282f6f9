' Maps MaritalStatusEntity to the MaritalStatus table. Constraints are set first and column names
' second. EF combines repeated Property calls on the same member, so splitting them does not
' change the result.
Imports DocuProCommon.Entities
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity
Imports System.Data.Entity.ModelConfiguration
Imports System.Data.Entity.Spatial
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
    Public Class MaritalStatusEntityMap

        Inherits EntityTypeConfiguration(Of MaritalStatusEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            Me.HasKey(Function(t) t.MaritalStatusID)
            ' With None, MaritalStatusID values come from the caller instead of an identity
            ' column.
            Me.Property(Function(t) t.MaritalStatusID).HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
            Me.Property(Function(t) t.Status).IsRequired.HasMaxLength(20)

            ' Table & Column Mappings
            Me.ToTable("MaritalStatus")
            Me.Property(Function(t) t.MaritalStatusID).HasColumnName("MaritalStatusID")
            ' IsRequired repeats the earlier call. Status stays a non-null, non-Unicode string of
            ' at most 20 characters.
            Me.Property(Function(t) t.Status).HasColumnName("Status").IsUnicode(False).IsRequired()

        End Sub
    End Class
End Namespace
