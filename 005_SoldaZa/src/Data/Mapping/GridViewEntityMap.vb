' Maps GridViewEntity to the GridViews table, with GridViewID as a database-generated identity
' key. Each row stores a UserID, a GridViewTypeID and free-form ViewData text.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping
    Public Class GridViewEntityMap
        Inherits EntityTypeConfiguration(Of GridViewEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
        Public Sub New()

            ' Table
            Me.ToTable("GridViews")

            ' Primary Key
            Me.HasKey(Function(x) x.GridViewId)

            ' Columns
            Me.Property(Function(x) x.GridViewId).HasColumnName("GridViewID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' UserID and GridViewTypeID are required plain int columns. This map configures no
            ' navigation or foreign-key relationship for them.
            Me.Property(Function(x) x.UserId).HasColumnName("UserID").IsRequired.HasColumnType("int")
            Me.Property(Function(x) x.GridViewTypeId).HasColumnName("GridViewTypeID").IsRequired.HasColumnType("int")
            ' No HasMaxLength is set, so EF applies no length validation to ViewData.
            Me.Property(Function(x) x.ViewData).HasColumnName("ViewData").IsOptional.IsUnicode(False).HasColumnType("varchar")

        End Sub

    End Class

End Namespace
