' Maps BookVaultEntity onto the BookVault table, with BookVaultID as the key and every column
' under its own property name.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class BookVaultEntityMap
        Inherits EntityTypeConfiguration(Of BookVaultEntity)
        ''' <summary>
        ''' Defines the properties and relationships for BookVaultEntity entity.
        ''' </summary>
        <CodeAnalysis.ExcludeFromCodeCoverage>
		Public Sub New()
			' Primary Key
			Me.HasKey(Function(t) t.BookVaultID)

			' Properties
			Me.Property(Function(t) t.Name).IsRequired().HasMaxLength(100)

			' Table & Column Mappings
			Me.ToTable("BookVault")
			Me.Property(Function(t) t.BookVaultID).HasColumnName("BookVaultID")
			' Name keeps the required flag and 100-character cap set above, so a null or longer
			' value fails validation on save.
			Me.Property(Function(t) t.Name).HasColumnName("Name")
			Me.Property(Function(t) t.Restricted).HasColumnName("Restricted")
			' ParentID is mapped only as a column; this map declares no relationship on it.
			Me.Property(Function(t) t.ParentID).HasColumnName("ParentID")
			Me.Property(Function(t) t.Active).HasColumnName("Active")
			Me.Property(Function(t) t.Removed).HasColumnName("Removed")
		End Sub
	End Class
End Namespace
