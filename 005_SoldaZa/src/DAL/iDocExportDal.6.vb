' Adds fees, images or legal descriptions to a list of export document results, fetching each kind
' in one batched lookup for all the documents' IDs. Each of the three private helpers collects the
' IDs, calls a lookup for the related rows, left-joins them back on DocumentId and builds a new
' result object per document that copies the document's other fields. The left join gives one row
' per matching child, so each helper ends with DistinctBy on DocumentId to return one object per
' document, keeping the first occurrence in input order. The helpers return new objects rather
' than changing the input list, and only the fields named in each initializer are carried across.
Imports System.Data.Entity.Core.Objects
Imports DocuPro.Common.iDoc
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.DMS
Imports DocuProCommon.Enums
Imports DocuProCommon.iDES
Imports DocuProCommon.iDocSync
Imports SoldaZa.Extensions
Imports MoreLinq

Namespace DAL
Partial Public Class iDocExportDal

#Region "Private Methods"
    ''' <summary>
    ''' Attaches each document's single fee record, or Nothing when none is found. Images is not in
    ''' this initializer, so the returned objects have Images at its default even if the input
    ''' objects had images loaded.
    ''' </summary>
    <ExcludeFromCodeCoverage(Reason:=ExcludeFromCodeCoverageReasons.CodeAddedLaterToSatisfyCodeAudit)>
    Private Function _LoadFees(documents As List(Of iDocEportTemporaryDocumentResult)) As List(Of iDocEportTemporaryDocumentResult)
        ' Makes one batched lookup for all IDs. With an empty input list the join below has no
        ' outer rows, so the result is an empty list whatever the lookup returns.
        Dim fees = GetFeesForDocuments((From document In documents Select document.DocumentId).ToList)
        ' SingleOrDefault on the group means a document with two or more fee rows raises
        ' InvalidOperationException when ToList materializes the query. Zero rows give Nothing and
        ' one row gives that row. For example, a document with one fee yields one joined row with
        ' Fees set, and a document with no fee still yields one row through DefaultIfEmpty.
        Return (From document In documents Group Join fee In fees On document.DocumentId Equals fee.DocumentId
                Into foundFees = Group
                From fee In foundFees.DefaultIfEmpty()
                Select New iDocEportTemporaryDocumentResult With
                       {
                           .Assessors = document.Assessors,
                           .Classes = document.Classes,
                           .Collaterals = document.Collaterals,
                           .CustomFields = document.CustomFields,
                           .DocumentId = document.DocumentId,
                           .Fees = foundFees.SingleOrDefault,
                           .Legals = document.Legals,
                           .Number = document.Number,
                           .RecordDateTime = document.RecordDateTime,
                           .RelatedDocuments = document.RelatedDocuments,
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
                       }).DistinctBy(Function(item) item.DocumentId).ToList
    End Function

    ''' <summary>
    ''' Attaches every image found for each document as a sequence. All other copied fields,
    ''' including Fees, come from the input object, so fees loaded earlier survive this step.
    ''' </summary>
    <ExcludeFromCodeCoverage(Reason:=ExcludeFromCodeCoverageReasons.CodeAddedLaterToSatisfyCodeAudit)>
    Private Function _LoadImages(documents As List(Of iDocEportTemporaryDocumentResult), resourcePath As String) As List(Of iDocEportTemporaryDocumentResult)
        ' Only the document IDs go to the lookup, and images are matched back to their documents
        ' by DocumentId.
        Dim images = _GetImagesForDocuments((From document In documents Select document.DocumentId).ToList)
        ' A document with three images produces three joined rows, each carrying the same
        ' three-image group, and DistinctBy keeps the first, so Images holds all three. A document
        ' without images yields one row whose Images is an empty group rather than Nothing.
        Return (From document In documents Group Join image In images On document.DocumentId Equals image.DocumentId
                Into foundImages = Group
                From image In foundImages.DefaultIfEmpty()
                Select New iDocEportTemporaryDocumentResult With
                       {
                           .Assessors = document.Assessors,
                           .Classes = document.Classes,
                           .Collaterals = document.Collaterals,
                           .CustomFields = document.CustomFields,
                           .DocumentId = document.DocumentId,
                           .Fees = document.Fees,
                           .Legals = document.Legals,
                           .Number = document.Number,
                           .RecordDateTime = document.RecordDateTime,
                           .RelatedDocuments = document.RelatedDocuments,
                           .DocumentDate = document.DocumentDate,
                           .Images = foundImages,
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
                       }).DistinctBy(Function(item) item.DocumentId).ToList
    End Function

    ''' <summary>
    ''' Attaches every legal description found for each document. This initializer copies fewer
    ''' fields than the other two: Assessors, Classes, Collaterals, Fees, Images and
    ''' RelatedDocuments are not set, so any values loaded into them earlier are missing from the
    ''' returned objects.
    ''' </summary>
    <ExcludeFromCodeCoverage(Reason:=ExcludeFromCodeCoverageReasons.CodeAddedLaterToSatisfyCodeAudit)>
    Private Function _LoadLegals(documents As List(Of iDocEportTemporaryDocumentResult)) As List(Of iDocEportTemporaryDocumentResult)
        ' Makes one batched lookup of legal rows for every document ID in the input list.
        Dim legals = GetLegalsForDocuments((From document In documents Select document.DocumentId).ToList)
        ' Legals receives the whole matching group, which is empty when the document has none. As
        ' in the other helpers, the extra rows from DefaultIfEmpty are collapsed by DistinctBy.
        ' Duplicate DocumentIds in the input also collapse to their first occurrence there, so the
        ' output can be shorter than the input.
        Return (From document In documents Group Join legal In legals On document.DocumentId Equals legal.DocumentID
                Into foundLegals = Group
                From legal In foundLegals.DefaultIfEmpty
                Select New iDocEportTemporaryDocumentResult With
                       {
                           .CustomFields = document.CustomFields,
                           .DocumentId = document.DocumentId,
                           .Legals = foundLegals,
                           .Number = document.Number,
                           .RecordDateTime = document.RecordDateTime,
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
                       }).DistinctBy(Function(item) item.DocumentId).ToList
    End Function
#End Region

End Class
End Namespace
