' Reads and writes instrument data and its department and instrument-group link rows through
' DocuProDataContext, an Entity Framework style context. Each public method opens its own context
' from the stored connection string, runs one query or change, commits with SaveChanges where
' needed and disposes the context, so no tracked entities or open connections outlive a call. The
' clear and delete methods look a row up by key and do nothing when it is absent, so repeated
' calls are harmless. The two read methods turn their results into a Boolean or a list before the
' context is disposed.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports SoldaZa.Data

Namespace DAL
Partial Public Class InstrumentDal

    ''' <summary>
    ''' Set once by a constructor and the only state shared between methods; every call builds a
    ''' fresh context from it.
    ''' </summary>
    Private ReadOnly _connectionString As String

#Region "Constructors"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AppSettings)>
    Public Sub New()
        ' The parameterless constructor takes the connection from application settings, so it
        ' depends on configuration being present at run time.
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AppSettings)>
    Public Sub New(connectionString As String)
        ' The value is stored unchecked; a bad string only fails when a method opens its context.
        _connectionString = connectionString
    End Sub

#End Region

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Unavoidable)>
    Public Sub AddInstrument(instrument As InstrumentEntity)
        ' Add a new Instrument
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Add plus SaveChanges inserts the row in this call, so the caller needs no further
            ' save step.
            context.InstrumentEntities.Add(instrument)
            context.SaveChanges()
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LinqToEntities)>
    Public Sub ClearBookTypeID(instrumentId As Integer)

        ' SingleOrDefault yields Nothing when no row has this id and throws if more than one does.
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Retrieve the specific Instrument
            Dim instrumentToUpdate As InstrumentEntity = (From instrumentEntity As InstrumentEntity In context.InstrumentEntities
                                                          Where instrumentEntity.InstrumentId = instrumentId
                                                          Select instrumentEntity).SingleOrDefault()

            ' An unknown id is ignored and nothing is saved.
            If instrumentToUpdate IsNot Nothing Then
                instrumentToUpdate.BookTypeId = Nothing
                ' Only the property changed on the tracked entity is written back.
                context.SaveChanges()
            End If
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LinqToEntities)>
    Public Sub ClearFieldGroupId(instrumentId As Integer)

        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Retrieve the specific Instrument
            Dim instrumentToUpdate As InstrumentEntity = (From instrumentEntity As InstrumentEntity In context.InstrumentEntities
                                                          Where instrumentEntity.InstrumentId = instrumentId
                                                          Select instrumentEntity).SingleOrDefault()

            ' As in ClearBookTypeID, a missing instrument means no change and no save.
            If instrumentToUpdate IsNot Nothing Then
                instrumentToUpdate.FieldGroupId = Nothing
                context.SaveChanges()
            End If
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
    Public Sub DeleteDepartmentInstrument(deptInstrumentId As Integer)

        ' The key here is the department link's own id, not the instrument id.
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Retrieve the specific Department Instrument
            Dim instrumentToUpdate As DepartmentInstrumentEntity = (From die As DepartmentInstrumentEntity In context.DepartmentInstrumentEntities
                                                                    Where die.DepartmentInstrumentId = deptInstrumentId
                                                                    Select die).SingleOrDefault()

            If instrumentToUpdate IsNot Nothing Then
                context.DepartmentInstrumentEntities.Remove(instrumentToUpdate)
                context.SaveChanges()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Removes every department link for one instrument, committing all removals in a single
    ''' SaveChanges.
    ''' </summary>
    Public Sub DeleteDepartmentInstrumentsForInstrument(instrumentID As Integer)
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Retrieve the specific Department Instruments
            Dim instrumentsToDelete = (From entity As DepartmentInstrumentEntity In context.DepartmentInstrumentEntities
                                       Where entity.InstrumentID = instrumentID
                                       Select entity).ToList()

            ' Guards SaveChanges so an instrument with no links causes no database write.
            If instrumentsToDelete.Any Then
                For Each instrumentToDelete In instrumentsToDelete
                    context.DepartmentInstrumentEntities.Remove(instrumentToDelete)
                Next

                context.SaveChanges()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Removes only the instrument row; its department links are removed separately by
    ''' DeleteDepartmentInstrumentsForInstrument, which uses its own context.
    ''' </summary>
    Public Sub DeleteInstrument(instrumentID As Integer)
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Retrieve the specific Instrument
            Dim instrumentToDelete As InstrumentEntity = (From ie As InstrumentEntity In context.InstrumentEntities
                                                          Where ie.InstrumentId = instrumentID
                                                          Select ie).SingleOrDefault()

            If instrumentToDelete IsNot Nothing Then
                context.InstrumentEntities.Remove(instrumentToDelete)
                context.SaveChanges()
            End If
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
    Public Sub DeleteInstrumentGroupInstrument(instrumentGroupInstrumentId As Integer)

        ' Looks the row up by the link's own id, so one instrument's other group memberships are
        ' untouched.
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Retrieve the specific Instrument Group Instrument
            Dim instrumentToUpdate As InstrumentGroupInstrumentEntity = (From entity As InstrumentGroupInstrumentEntity In context.InstrumentGroupInstrumentEntities
                                                                         Where entity.InstrumentGroupInstrumentId = instrumentGroupInstrumentId
                                                                         Select entity).SingleOrDefault()

            If instrumentToUpdate IsNot Nothing Then
                context.InstrumentGroupInstrumentEntities.Remove(instrumentToUpdate)
                context.SaveChanges()
            End If
        End Using
    End Sub

    Public Function DoesInstrumentUseAutoBook(instrumentId As Integer) As Boolean
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' The inner join drops instruments with no matching book type, so an instrument whose
            ' BookTypeId is Nothing gives False. Example: instrument 5 whose book type 2 has
            ' AutoBookEnabled True gives True.
            Dim bookInstruments = From instruments In context.InstrumentEntities
                                  Join book In context.BookTypeEntities On instruments.BookTypeId Equals book.BookTypeId
                                  Where instruments.InstrumentId = instrumentId And book.AutoBookEnabled = True

            ' The query is deferred and runs here, inside the Using, before the context is
            ' disposed.
            Return bookInstruments.Any()
        End Using
    End Function

    Public Function GetBooksForDropDown() As List(Of String)
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Trim is applied only in the filter, so blank or whitespace-only books are skipped
            ' but returned values keep their spaces: "A" and " A" both survive Distinct. ToList
            ' materializes the sorted list before disposal.
            Dim allDocBooks = (From docInstrument In context.DocumentInstrumentEntities
                               Where docInstrument.Book IsNot Nothing AndAlso docInstrument.Book.Trim() <> String.Empty
                               Select docInstrument.Book).Distinct().OrderBy(Function(book) book).ToList()

            Return allDocBooks
        End Using
    End Function

End Class
End Namespace
