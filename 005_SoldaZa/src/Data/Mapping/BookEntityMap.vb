Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    ''' <summary>
    ''' Maps record books to Books. Only BookName has a length limit, 30 characters. BookTypeID is
    ''' mapped with no relationship declared here.
    ''' </summary>
    Public Class BookEntityMap
        Inherits EntityTypeConfiguration(Of BookEntity)
        ''' <summary>
        ''' Defines the properties and relationships for BookEntity entity.
        ''' </summary>
        <CodeAnalysis.ExcludeFromCodeCoverage>
		Public Sub New()
			' Primary Key
			Me.HasKey(Function(t) t.BookID)

			' Properties
			Me.Property(Function(t) t.BookName).HasMaxLength(30)

			' Table & Column Mappings
			Me.ToTable("Books")
			Me.Property(Function(t) t.BookID).HasColumnName("BookID")
			Me.Property(Function(t) t.BookTypeID).HasColumnName("BookTypeID")
			Me.Property(Function(t) t.BookName).HasColumnName("BookName")
		End Sub
	End Class
End Namespace
