' Maps UserDepartmentEntity onto the UserDept table, keyed by UserDepartmentId, linking a user to
' a department with a flag for the default department.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping

    ''' <summary>
    ''' Defines the <see cref="UserDepartmentEntity"/> mapping against the corresponding tables
    ''' </summary>
    Public Class UserDepartmentEntityMap
        Inherits EntityTypeConfiguration(Of UserDepartmentEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.UserDepartmentId)

            ' Table and Column Mappings
            Me.ToTable("UserDept")
            Me.Property(Function(t) t.UserDepartmentId).HasColumnName("UserDeptID")
            Me.Property(Function(t) t.UserId).HasColumnName("UserID")
            Me.Property(Function(t) t.DepartmentId).HasColumnName("DeptID")
            ' The flag lives in a column named Default, which is a reserved word in SQL. DeptID
            ' and UserDeptID also differ from their property names, so these three renames must
            ' stay in step with the table.
            Me.Property(Function(t) t.IsDefaultDepartment).HasColumnName("Default")
        End Sub

    End Class

End Namespace
