Imports System.Data.SqlClient
Imports DocuPro.Common.Data.Configuration
Imports DocuPro.Security.EncryptionUtility
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports SoldaZa.Data
Imports MoreLinq.Extensions
Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects

Namespace DAL
Partial Public Class InstrumentDal

    ''' <summary>
    ''' Reads and maintains instrument data through Entity Framework, with every method opening its
    ''' own DocuProDataContext from _connectionString and disposing it before returning, so no
    ''' tracked state carries over between calls. Most methods build a LINQ query that runs on the
    ''' server only when Any, SingleOrDefault or ToList is called, and return a list or a yes/no
    ''' answer. One method clears a book type reference from the matching instruments and saves.
    ''' Another empties five instrument tables with raw SQL.
    ''' </summary>
    Public Function GetVolumesForDropDown() As List(Of String)
        Using dbContext = New DocuProDataContext(_connectionString)
            Dim mainQuery = (From docInstrument In dbContext.DocumentInstrumentEntities
                             Where docInstrument.VolCert IsNot Nothing AndAlso docInstrument.VolCert.Trim() <> String.Empty
                             Select docInstrument.VolCert)
            ' Distinct comes before OrderBy because Entity Framework drops an ordering that is
            ' applied before Distinct. The trim applies only to the filter, so " 12" and "12" both
            ' come back as separate entries.
            Return mainQuery.Distinct().OrderBy(Function(book) book).ToList()
        End Using
    End Function

    ''' <summary>
    ''' True when at least one document-instrument row references the id. Any becomes an existence
    ''' test on the server, so no rows are loaded.
    ''' </summary>
    Public Function IsInstrumentAssociatedWithDocuments(instrumentId As Integer) As Boolean
        Using dbContext = New DocuProDataContext(_connectionString)
            Dim mainQuery = From documentInstrumentEntity In dbContext.DocumentInstrumentEntities
                            Where documentInstrumentEntity.InstrumentId = instrumentId
                            Select documentInstrumentEntity.DocumentInstrumentId

            Return mainQuery.Any()
        End Using
    End Function

    ''' <summary>
    ''' Follows the same pattern as the document check, but over receipt items: it is True once any
    ''' receipt item carries the instrument id.
    ''' </summary>
    Public Function IsInstrumentAssociatedWithReceipts(instrumentId As Integer) As Boolean
        Using dbContext = New DocuProDataContext(_connectionString)
            Dim mainQuery = From receiptItemEntity In dbContext.ReceiptItemEntities
                            Where receiptItemEntity.InstrumentId = instrumentId
                            Select receiptItemEntity.ReceiptItemId

            Return mainQuery.Any()
        End Using
    End Function

    Public Function IsInstrumentDocumentType(instrumentId As Integer) As Boolean
        Using dbContext = New DocuProDataContext(_connectionString)
            Dim mainQuery = From instrumentEntity In dbContext.InstrumentEntities
                            Where instrumentEntity.InstrumentId = instrumentId And instrumentEntity.IsDocumentType

            ' SingleOrDefault throws if more than one row matches the id, and returns Nothing when
            ' the instrument is missing or not a document type.
            Return mainQuery.SingleOrDefault() IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' True only when the row with this id has ExportToiDoc set to True, and a null ExportToiDoc
    ''' counts as not flagged. And and AndAlso share one precedence level and group left to right,
    ''' so all three conditions must hold.
    ''' </summary>
    Public Function IsInstrumentFlaggedForIDoc(instrumentId As Integer) As Boolean
        Using dbContext = New DocuProDataContext(_connectionString)
            Dim mainQuery = From instrumentEntity In dbContext.InstrumentEntities
                            Where instrumentEntity.InstrumentId = instrumentId And
                                instrumentEntity.ExportToiDoc.HasValue AndAlso instrumentEntity.ExportToiDoc.Value

            Return mainQuery.SingleOrDefault() IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Checks for a clash with another instrument. Rows with the given id are left out, so an
    ''' instrument keeping its own code is not a clash. For example, if instrument 5 has code ABC,
    ''' checking ABC with id 5 gives False, and checking it with id 7 gives True.
    ''' </summary>
    Public Function IsInstrumentCodeUsed(codeToCheck As String, instrumentId As Integer) As Boolean
        Using dbContext = New DocuProDataContext(_connectionString)
            Dim mainQuery = From instrumentEntity In dbContext.InstrumentEntities
                            Where instrumentEntity.Code = codeToCheck And instrumentEntity.InstrumentId <> instrumentId

            Return mainQuery.Any()
        End Using
    End Function

    ''' <summary>
    ''' Unlike the other checks, this one matches by code rather than by id. It is True if any
    ''' instrument with that code has ERecord True, and a null ERecord counts as False.
    ''' </summary>
    Public Function IsInstrumentCodeValidERecordingInstrument(instrumentCode As String) As Boolean
        Using dbContext = New DocuProDataContext(_connectionString)
            Dim mainQuery = From instrumentEntity In dbContext.InstrumentEntities
                            Where instrumentEntity.Code = instrumentCode And
                            instrumentEntity.ERecord.HasValue AndAlso instrumentEntity.ERecord.Value

            Return mainQuery.Any()
        End Using
    End Function

    ''' <summary>
    ''' Applies the same exclusion rule as the code check, but to Name. The equality is evaluated by
    ''' the database, so its collation decides whether case differences count.
    ''' </summary>
    Public Function IsInstrumentNameUsed(nameToCheck As String, instrumentId As Integer) As Boolean
        Using dbContext = New DocuProDataContext(_connectionString)
            Dim mainQuery = From instrumentEntity In dbContext.InstrumentEntities
                            Where instrumentEntity.Name = nameToCheck And instrumentEntity.InstrumentId <> instrumentId

            Return mainQuery.Any()
        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TwoWayDependency)>
    Public Sub SetBookTypeIDToNullForBookType(bookTypeID As Integer)
        Using dbContext = New DocuProDataContext(_connectionString)
            Dim getInstrumentsForBookTypeQuery = From instrumentEntity In dbContext.InstrumentEntities
                                                 Where instrumentEntity.BookTypeId = bookTypeID
                                                 Select instrumentEntity

            ' The matching rows are loaded first so the context tracks each change made in the
            ' loop.
            Dim instrumentsToUpdate = getInstrumentsForBookTypeQuery.ToList()

            For Each item In instrumentsToUpdate
                item.BookTypeId = Nothing
            Next

            ' Nothing is saved when no instrument had this book type.
            If instrumentsToUpdate.Count > 0 Then
                ' A single SaveChanges call sends all the updates together, so they commit as one
                ' unit.
                dbContext.SaveChanges()
            End If
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotImplementedYet)>
    Public Sub TruncateInstrumentsTable()
        ' Empties Instruments and four other tables with raw SQL, which bypasses the context's
        ' change tracking.
        Using dbContext = New DocuProDataContext(_connectionString)
            ' Each command runs as its own statement with no shared transaction, so if a later one
            ' fails, the tables already emptied stay empty.
            dbContext.Database.ExecuteSqlCommand("DELETE FROM [Instruments];")
            ' RESEED to 0 makes the next row inserted after the delete get identity 1, so reloaded
            ' data starts its ids from 1 again.
            dbContext.Database.ExecuteSqlCommand(String.Format("DBCC CHECKIDENT ('[Instruments]', RESEED, {0});", 0))

            ' DeptInstruments, DocInstruments and InstrumentGroupInstruments each get the same
            ' delete-then-reseed pair as Instruments.
            dbContext.Database.ExecuteSqlCommand("DELETE FROM [DeptInstruments];")
            dbContext.Database.ExecuteSqlCommand(String.Format("DBCC CHECKIDENT ('[DeptInstruments]', RESEED, {0});", 0))

            dbContext.Database.ExecuteSqlCommand("DELETE FROM [DocInstruments];")
            dbContext.Database.ExecuteSqlCommand(String.Format("DBCC CHECKIDENT ('[DocInstruments]', RESEED, {0});", 0))

            dbContext.Database.ExecuteSqlCommand("DELETE FROM [InstrumentGroupInstruments];")
            dbContext.Database.ExecuteSqlCommand(String.Format("DBCC CHECKIDENT ('[InstrumentGroupInstruments]', RESEED, {0});", 0))

            ' InstrumentForms is only deleted from. No CHECKIDENT follows, so its identity seed is
            ' left as it was.
            dbContext.Database.ExecuteSqlCommand("DELETE FROM [InstrumentForms];")
        End Using
    End Sub
End Class

End Namespace
