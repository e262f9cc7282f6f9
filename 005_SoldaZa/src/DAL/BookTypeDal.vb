Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.Data

Namespace DAL
''' <summary>
''' Reads the BookTypes table; DocumentDal adds, updates and deletes its rows. Each method opens
''' and disposes its own context.
''' </summary>
Public Class BookTypeDal

#Region " Class Level Variables "

    ''' <summary>
    ''' Each method uses this to open a new DocuProDataContext, so nothing is cached between calls.
    ''' </summary>
    Private ReadOnly _connectionString As String

#End Region

#Region " Constructors "

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughCode)>
    Public Sub New()
        ' Falls back to the connection string in the application settings.
        Me._connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughCode)>
    Public Sub New(connectionString As String)
        Me._connectionString = connectionString
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The book type with its instruments, mapped as DocumentDal.AddBookType maps it the other
    ''' way; Nothing when no row has this id.
    ''' </summary>
    Public Function GetBookType(bookTypeId As Integer) As BookType

        ' One context serves both the book type query and the instrument query that follows it.
        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            ' SingleOrDefault gives Nothing when no row has the id and throws if more than one
            ' does. Nullable flags become False when null: AutoBookEnabled null or False gives
            ' AutoBook False, and True gives True. AllowSpanMultipleBooks is copied with no such
            ' mapping.
            Dim bookType = (From bte In objDocuProDataContext.BookTypeEntities
                            Where bte.BookTypeId = bookTypeId
                            Select New BookType With {
                                .BookTypeID = bte.BookTypeId,
                                .TypeName = bte.TypeName,
                                .CurrentBookName = bte.CurrentBookName,
                                .MaxAvailablePages = bte.MaxPagesPerBook,
                                .NextAvailablePage = bte.NextAvailablePage,
                                .IncrementType = bte.IncrementBy,
                                .AutoBook = bte.AutoBookEnabled.HasValue AndAlso bte.AutoBookEnabled.Value,
                                .CurrentVolCertName = bte.CurrentVolCertName,
                                .AllowOverage = bte.AllowOverage.HasValue AndAlso bte.AllowOverage.Value,
                                .AllowSpanMultipleBooks = bte.AllowSpanMultipleBooks,
                                .AutoRoll = bte.AutoRoll.HasValue AndAlso bte.AutoRoll.Value}).SingleOrDefault()

            ' The instruments come from a second query and are loaded only when the book type
            ' exists, so an unknown id still returns Nothing.
            If bookType IsNot Nothing Then
                ' The filter uses the bookTypeId argument, which equals bookType.BookTypeID here,
                ' and the results are sorted by instrument name. A book type with no instruments
                ' gets an empty list.
                bookType.AssociatedInstruments = (From ie In objDocuProDataContext.InstrumentEntities
                                                  Where ie.BookTypeId = bookTypeId
                                                  Order By ie.Name
                                                  Select New InstrumentLite With {.InstrumentId = ie.InstrumentId, .InstrumentName = ie.Name}).ToList()
            End If

            Return bookType

        End Using

    End Function

    ''' <summary>
    ''' Every book type, ordered by name.
    ''' </summary>
    Public Function GetBookTypeComboBoxItems() As List(Of StandardComboBoxItem)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            ' Value carries the book type id and DisplayText carries its name, so a selected Value
            ' can be passed straight to GetBookType.
            Return (From bte In objDocuProDataContext.BookTypeEntities
                    Order By bte.TypeName
                    Select New StandardComboBoxItem With {.DisplayText = bte.TypeName, .Value = bte.BookTypeId}).ToList()

        End Using

    End Function

    ''' <summary>
    ''' Every book type, ordered by name.
    ''' </summary>
    Public Function GetBookTypesList() As List(Of BookTypeListItem)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            ' This is a lighter projection than GetBookType, with no instruments, page limit or
            ' other flags. It keeps the same null-to-False rule for AutoBook.
            Return (From bte In objDocuProDataContext.BookTypeEntities
                    Order By bte.TypeName
                    Select New BookTypeListItem With {
                        .BookTypeID = bte.BookTypeId,
                        .TypeName = bte.TypeName,
                        .CurrentBookName = bte.CurrentBookName,
                        .NextAvailablePage = bte.NextAvailablePage,
                        .AutoBook = bte.AutoBookEnabled.HasValue AndAlso bte.AutoBookEnabled.Value}).ToList()

        End Using

    End Function

    Public Function HasAnyAutoBook() As Boolean

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            ' This is True when at least one book type has AutoBookEnabled set to True. Rows with
            ' a null flag count as off, and an empty table gives False.
            Return (From bte In objDocuProDataContext.BookTypeEntities
                    Where bte.AutoBookEnabled.HasValue AndAlso bte.AutoBookEnabled.Value).Any()

        End Using

    End Function

    ''' <summary>
    ''' The book type being edited is excluded by its id, so keeping its own name is not a clash.
    ''' </summary>
    Public Function IsBookTypeNameUsed(typeName As String, bookTypeIdToIgnore As Integer) As Boolean

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            ' The name comparison runs in SQL, so whether case matters follows the database
            ' collation. For a new book type, pass an id that no row holds so that every row is
            ' checked.
            Return (From bte In objDocuProDataContext.BookTypeEntities
                    Where bte.TypeName = typeName And bte.BookTypeId <> bookTypeIdToIgnore).Any()

        End Using

    End Function

#End Region

End Class
End Namespace
