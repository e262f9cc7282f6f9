' Maps BookVaultImageEntity onto the BookVaultImages table, keyed by BookVaultImagesID, and
' requires RelativePath and FileName with length caps of 255 and 200.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class BookVaultImageEntityMap
        Inherits EntityTypeConfiguration(Of BookVaultImageEntity)
        ''' <summary>
        ''' Defines the properties and relationships for BookVaultImageEntity entity.
        ''' </summary>
        <CodeAnalysis.ExcludeFromCodeCoverage>
		Public Sub New()
			' Primary Key
			Me.HasKey(Function(t) t.BookVaultImagesID)

			' Properties
			Me.Property(Function(t) t.RelativePath).IsRequired().HasMaxLength(255)
			Me.Property(Function(t) t.FileName).IsRequired().HasMaxLength(200)

			' Table & Column Mappings
			Me.ToTable("BookVaultImages")
			Me.Property(Function(t) t.BookVaultImagesID).HasColumnName("BookVaultImagesID")
			Me.Property(Function(t) t.RelativePath).HasColumnName("RelativePath")
			Me.Property(Function(t) t.FileName).HasColumnName("FileName")
			Me.Property(Function(t) t.PageNumber).HasColumnName("PageNumber")
			' CreatedDocumentID is the only property here whose column name differs; it is stored
			' as CreatedDocID.
			Me.Property(Function(t) t.CreatedDocumentID).HasColumnName("CreatedDocID")
			' BookVaultID is mapped as a plain column, and no relationship to BookVault is
			' configured in this map.
			Me.Property(Function(t) t.BookVaultID).HasColumnName("BookVaultID")
		End Sub
	End Class
End Namespace
