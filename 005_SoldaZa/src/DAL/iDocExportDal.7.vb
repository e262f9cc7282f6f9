' Attaches parties and related documents to temporary export document results, and builds removal
' documents from event log entries. Each loader fetches the child rows for all of the documents'
' ids in one call, left-joins them to the documents by DocumentId, and rebuilds each result with
' its matched rows attached as a group. Because the join gives one row per match, each loader then
' collapses its output back to one result per DocumentId. _LoadRelatedDocs copies Parties and
' Legals from its input, so parties attached by an earlier _LoadParties pass carry through.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.iDocSync
Imports MoreLinq

Namespace DAL
    Partial Public Class iDocExportDal


        ''' <summary>
        ''' Returns new result objects rather than changing the inputs. Only the listed properties
        ''' are copied, and Parties is replaced by the joined group.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.InjectionOfDependencies)>
        Private Function _LoadParties(documents As List(Of iDocEportTemporaryDocumentResult)) As List(Of iDocEportTemporaryDocumentResult)
            ' Party rows for every document come from a single lookup keyed by the list of
            ' document ids.
            Dim parties = GetPartiesForDocuments((From item In documents Select item.DocumentId).ToList())
            ' The group join with DefaultIfEmpty makes a left join. A document with three parties
            ' gives three rows, and each row holds the same group of all three parties. A document
            ' with no parties still gives one row, with an empty group.
            Dim leftJoinResult = From
            document In documents
            Group Join
            partyEntity In parties
            On document.DocumentId Equals partyEntity.DocumentID
            Into foundParties = Group
            From findParty In foundParties.DefaultIfEmpty()
            Select New iDocEportTemporaryDocumentResult With {
                    .CustomFields = document.CustomFields,
                    .DocumentId = document.DocumentId,
                    .Number = document.Number,
                    .RecordDateTime = document.RecordDateTime,
                    .DocumentDate = document.DocumentDate,
                    .Pages = document.Pages,
                    .Parties = foundParties,
                    .ReturnTo = document.ReturnTo,
                    .ReturnAddress1 = document.ReturnAddress1,
                    .ReturnAddress2 = document.ReturnAddress2,
                    .ReturnCity = document.ReturnCity,
                    .ReturnState = document.ReturnState,
                    .ReturnZip = document.ReturnZip,
                    .ReturnDate = document.ReturnDate,
                    .Restricted = document.Restricted,
                    .ValidatedDate = document.ValidatedDate,
                    .Notes = document.Notes,
                    .Consideration = document.Consideration,
                    .Description = document.Description,
                    .FileNumber = document.FileNumber,
                    .ReleasedBy = document.ReleasedBy,
                    .ExpirationDate = document.ExpirationDate,
                    .MortgageAmount = document.MortgageAmount,
                    .InstrumentId = document.InstrumentId,
                    .InstrumentName = document.InstrumentName,
                    .IsInstrumentRestricted = document.IsInstrumentRestricted,
                    .Book = document.Book,
                    .Page = document.Page,
                    .BookType = document.BookType,
                    .Department = document.Department,
                    .Type = document.Type,
                    .VolCert = document.VolCert
                }

            ' DistinctBy keeps the first row for each DocumentId. In the example above, the three
            ' rows become one result that holds all three parties. Input documents that share a
            ' DocumentId are also merged into one result here.
            Return leftJoinResult.DistinctBy(Function(item) item.DocumentId).ToList()
        End Function

        ''' <summary>
        ''' Works like _LoadParties, but attaches related documents. It also keeps the Legals and
        ''' Parties already on each input.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.InjectionOfDependencies)>
        Private Function _LoadRelatedDocs(documents As List(Of iDocEportTemporaryDocumentResult)) As List(Of iDocEportTemporaryDocumentResult)
            ' Related documents for all input ids come from one call and are matched to their
            ' source document by DocumentId.
            Dim relatedDocumentsResults = _GetRelatedDocumentsForDocument((From item In documents Select item.DocumentId).ToList())

            ' A document with no related documents still gives one row, with an empty
            ' RelatedDocuments group. One with n matches gives n rows that share the same group.
            Dim leftJoinResult = From
            document In documents
            Group Join
            relatedDoc In relatedDocumentsResults
            On document.DocumentId Equals relatedDoc.DocumentId
            Into foundRelatedDocuments = Group
            From findRelatedDocs In foundRelatedDocuments.DefaultIfEmpty()
            Select New iDocEportTemporaryDocumentResult With {
                    .CustomFields = document.CustomFields,
                    .DocumentId = document.DocumentId,
                    .Legals = document.Legals,
                    .Number = document.Number,
                    .RecordDateTime = document.RecordDateTime,
                    .RelatedDocuments = foundRelatedDocuments,
                    .DocumentDate = document.DocumentDate,
                    .Pages = document.Pages,
                    .Parties = document.Parties,
                    .ReturnTo = document.ReturnTo,
                    .ReturnAddress1 = document.ReturnAddress1,
                    .ReturnAddress2 = document.ReturnAddress2,
                    .ReturnCity = document.ReturnCity,
                    .ReturnState = document.ReturnState,
                    .ReturnZip = document.ReturnZip,
                    .ReturnDate = document.ReturnDate,
                    .Restricted = document.Restricted,
                    .ValidatedDate = document.ValidatedDate,
                    .Notes = document.Notes,
                    .Consideration = document.Consideration,
                    .Description = document.Description,
                    .FileNumber = document.FileNumber,
                    .ReleasedBy = document.ReleasedBy,
                    .ExpirationDate = document.ExpirationDate,
                    .MortgageAmount = document.MortgageAmount,
                    .InstrumentId = document.InstrumentId,
                    .InstrumentName = document.InstrumentName,
                    .IsInstrumentRestricted = document.IsInstrumentRestricted,
                    .Book = document.Book,
                    .Page = document.Page,
                    .BookType = document.BookType,
                    .Department = document.Department,
                    .Type = document.Type,
                    .VolCert = document.VolCert
                }

            ' Brings the result back to one entry per DocumentId, keeping the first row of each
            ' group.
            Dim d = leftJoinResult.DistinctBy(Function(item) item.DocumentId).ToList()
            ' The joined results still hold their matched related documents through their groups.
            ' Only this local's reference to the full fetched list is dropped.
            relatedDocumentsResults = Nothing 'Free Up Memory please.

            Return d
        End Function

        ''' <summary>
        ''' Sets only DocumentNumber, which comes from the event log entry's Details and Title. All
        ''' other RemovalDocument properties keep their defaults.
        ''' </summary>
        Private Function BuildRemovalDocument(result As EventLogEntity) As RemovalDocument
            Return New RemovalDocument With {
                    .DocumentNumber = _DetermineDocumentNumberForRemovalDocument(result.Details, result.Title)
                }
        End Function

    End Class

End Namespace
