' Maps group entities to the Groups table. GroupID is the key, and each property gets a column of
' the same name.
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
    Public Class GroupEntityMap
        Inherits EntityTypeConfiguration(Of GroupEntity)

        <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.GroupID)

            ' Properties
            Me.Property(Function(t) t.Name).HasMaxLength(150)
            ' Name may hold up to 150 characters and Description up to 250. Longer values fail
            ' Entity Framework validation when saved.
            Me.Property(Function(t) t.Description).HasMaxLength(250)

            ' Table & Column Mappings
            Me.ToTable("Groups")
            Me.Property(Function(t) t.GroupID).HasColumnName("GroupID")
            Me.Property(Function(t) t.Name).HasColumnName("Name")
            Me.Property(Function(t) t.Description).HasColumnName("Description")
        End Sub
    End Class

End Namespace
