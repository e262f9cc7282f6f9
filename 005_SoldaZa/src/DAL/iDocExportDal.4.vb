' Loads export data for a set of documents through Entity Framework. One helper fetches the images
' that may be exported for a list of document ids, querying them in batches of up to 1000 ids. The
' other attaches assessor records to temporary document results, keeping exactly one result per
' document id. The two helpers share no state; only the image helper opens a data context, using
' the class's connection string.
Imports MoreLinq
Imports System.Data.Entity
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.iDocSync
Imports SoldaZa.Data

Namespace DAL
Partial Public Class iDocExportDal

    ''' <summary>
    ''' Returns the images of the given documents whose image type is not private and is flagged for
    ''' export, with each image id listed at most once per batch.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityFramework)>
    Private Function _GetImagesForDocuments(ByVal documentIds As List(Of Integer)) As List(Of DocumentImage)
        Dim result As New List(Of DocumentImage)

        ' A single context serves every batch and is disposed only after the last batch has been
        ' read.
        Using dbContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' The ids are copied so that RemoveRange below shrinks this copy, not the caller's
            ' list; an empty input skips the loop and returns an empty list.
            Dim ids = New List(Of Integer)
            Dim maxFoundIdCount = documentIds.Count
            Dim documentIdsIndex = 0
            ids.AddRange(documentIds)

            ' For example, 2500 ids run three batches of 1000, 1000 and 500; the index reaches
            ' 1000, 2000 and 2500, and the loop then stops.
            While documentIdsIndex < maxFoundIdCount
                Dim LegalIds = ids.Take(1000).ToList() 'Passing large lists into EF causes an error because the query string is too big. Need to take the found ids in batches.

                ' The index counts how many ids have been consumed, so the loop ends once every id
                ' has gone into a batch.
                documentIdsIndex = documentIdsIndex + LegalIds.Count
                ' Dropping the ids just taken lets the next Take read the following batch.
                ids.RemoveRange(0, LegalIds.Count)

                ' The inner join drops any image with no matching image type, and images with no
                ' document id are excluded first; a missing page number becomes the string "0".
                Dim queryResult = dbContext.ImageEntities.Where(Function(imageEntity) imageEntity.DocumentId.HasValue).Select(Function(imageEntity) imageEntity).
                                  Join(dbContext.ImageTypeEntities,
                                       Function(imageEntity) imageEntity.ImageTypeId,
                                       Function(imageTypeEntity) imageTypeEntity.ImageTypeId,
                                       Function(imageEntity, imageTypeEntity) New With {.imageEntity = imageEntity, .imageTypeEntity = imageTypeEntity}).
                                  Where(Function(joined) LegalIds.Contains(joined.imageEntity.DocumentId.Value) And (Not joined.imageTypeEntity.IsPrivate) And joined.imageTypeEntity.ExportToiDoc).
                                  Select(Function(joined) New DocumentImage With {
                                  .ImageId = joined.imageEntity.ImageId,
                                  .DocumentId = joined.imageEntity.DocumentId,
                                  .LastModified = joined.imageEntity.LastModified,
                                  .RelativePath = joined.imageEntity.RelativePath,
                                  .Filename = joined.imageEntity.Filename,
                                  .Page = CStr(If(joined.imageEntity.PageNumber.HasValue, joined.imageEntity.PageNumber.Value, 0))
                                  })

                ' Enumerating here runs the query while LegalIds still holds the current batch;
                ' repeated image ids within the batch are collapsed to the first one.
                result.AddRange(queryResult.DistinctBy(Function(item) item.ImageId).ToList())
            End While
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Returns a copy of each document with its assessor records attached, keeping one row per
    ''' document id and the input's order.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityFramework)>
    Private Function _LoadAssessorNumbers(ByVal documents As List(Of iDocEportTemporaryDocumentResult)) As List(Of iDocEportTemporaryDocumentResult)
        With documents
            ' Assessors for every document are fetched in one call and then matched in memory.
            Dim assessorNumbers As List(Of DocumentAssessor) = GetAssessorNumbersForDocuments(.Select(Function(item) item.DocumentId).ToList())

            ' GroupJoin with DefaultIfEmpty keeps documents that have no assessors, giving one row
            ' with an empty group. The result selector uses the whole group rather than the single
            ' match, so a document with three assessors yields three identical rows. DistinctBy
            ' then keeps the first row for each document id, which also drops repeated ids in the
            ' input.
            Return documents.GroupJoin(
                        assessorNumbers,
                        Function(document) document.DocumentId,
                        Function(number) number.DocumentId,
                        Function(document, number) New With {
                            .document = document,
                            .foundAssesors = number}).
                    SelectMany(Function(item) item.foundAssesors.DefaultIfEmpty(), Function(joined, number) New iDocEportTemporaryDocumentResult With {
                                   .Assessors = joined.foundAssesors,
                                   .CustomFields = joined.document.CustomFields,
                                   .DocumentId = joined.document.DocumentId,
                                   .Legals = joined.document.Legals,
                                   .Number = joined.document.Number,
                                   .RecordDateTime = joined.document.RecordDateTime,
                                   .RelatedDocuments = joined.document.RelatedDocuments,
                                   .DocumentDate = joined.document.DocumentDate,
                                   .Pages = joined.document.Pages,
                                   .Parties = joined.document.Parties,
                                   .ReturnTo = joined.document.ReturnTo,
                                   .ReturnAddress1 = joined.document.ReturnAddress1,
                                   .ReturnAddress2 = joined.document.ReturnAddress2,
                                   .ReturnCity = joined.document.ReturnCity,
                                   .ReturnState = joined.document.ReturnState,
                                   .ReturnZip = joined.document.ReturnZip,
                                   .ReturnDate = joined.document.ReturnDate,
                                   .Restricted = joined.document.Restricted,
                                   .ValidatedDate = joined.document.ValidatedDate,
                                   .Notes = joined.document.Notes,
                                   .Consideration = joined.document.Consideration,
                                   .Description = joined.document.Description,
                                   .FileNumber = joined.document.FileNumber,
                                   .ReleasedBy = joined.document.ReleasedBy,
                                   .ExpirationDate = joined.document.ExpirationDate,
                                   .MortgageAmount = joined.document.MortgageAmount,
                                   .InstrumentId = joined.document.InstrumentId,
                                   .InstrumentName = joined.document.InstrumentName,
                                   .IsInstrumentRestricted = joined.document.IsInstrumentRestricted,
                                   .Book = joined.document.Book,
                                   .Page = joined.document.Page,
                                   .BookType = joined.document.BookType,
                                   .Department = joined.document.Department,
                                   .Type = joined.document.Type,
                                   .VolCert = joined.document.VolCert}).
                    DistinctBy(Function(item) item.DocumentId).
                    ToList()
        End With
    End Function
End Class
End Namespace
