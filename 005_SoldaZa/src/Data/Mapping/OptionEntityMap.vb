' Maps OptionEntity onto the Options table. Each row holds an OptionKey and OptionValue pair
' alongside department, user and workstation columns.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
    Public Class OptionEntityMap
        Inherits EntityTypeConfiguration(Of DocuProCommon.Entities.OptionEntity)
        <ExcludeFromCodeCoverage()>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.OptionId)

            ' Properties
            Me.Property(Function(t) t.Workstation).HasMaxLength(50)
            Me.Property(Function(t) t.OptionKey).HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("Options")
            Me.Property(Function(t) t.OptionId).HasColumnName("OptionID")
            ' DepartmentId is stored in the shortened DeptID column, the only column here whose
            ' name does not follow its property.
            Me.Property(Function(t) t.DepartmentId).HasColumnName("DeptID")
            Me.Property(Function(t) t.UserId).HasColumnName("UserID")
            Me.Property(Function(t) t.Workstation).HasColumnName("Workstation")
            Me.Property(Function(t) t.OptionKey).HasColumnName("OptionKey")
            ' OptionValue gets no length cap in this map, unlike Workstation and OptionKey, which
            ' are capped at 50 characters each.
            Me.Property(Function(t) t.OptionValue).HasColumnName("OptionValue")

        End Sub
    End Class
End Namespace
