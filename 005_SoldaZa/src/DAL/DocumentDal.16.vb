' ResetModifiedDate finds documents through their primary instrument rows using optional filters,
' stamps each one's ModifiedDate with a single shared time unless only a count is wanted, and
' returns them in the result. When images are requested, the selected document IDs are then walked
' in batches of 2500, and each batch's images are loaded, stamped with the same time and saved in
' a fresh context. The IDs collected in failedDocuments are the only link between the document
' step and the image step.
Imports DocuPro.Security.Encryption
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports SoldaZa.Data
Imports DocuProCommon.Enums
Imports DocuProCommon.CDS
Imports DocuProCommon.Jobs
Imports SoldaZa.Domain
Imports DocuProCommon.Exceptions
Imports LinqKit
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports EntityFramework.Extensions
Imports DocuProCommon.POCO.Results
Imports DocuProCommon.Extensions
Imports DocuProCommon.CustomException

Namespace DAL
    Partial Public Class DocumentDal
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DTO)>
        Public Function ResetModifiedDate(criteria As DocumentResyncCriteria) As DocumentResyncResult
            Dim result As New DocumentResyncResult()
            Dim failedDocuments As New List(Of Integer)

            Dim documents As List(Of DocumentEntity)
            Dim images As List(Of ImageEntity)

            ' The time is read once, so every document and image touched by this call gets the
            ' identical ModifiedDate.
            Dim now As Date = DateAndTime.Now

            Using context As New DocuProDataContext(_connectionString)
                Dim documentSet As DbSet(Of DocumentEntity) = context.DocumentEntities
                Dim documentInstrumentSet As DbSet(Of DocumentInstrumentEntity) = context.DocumentInstrumentEntities

                ' The inner join on primary instrument rows means a document with no primary
                ' instrument is never selected.
                Dim repDocQ = From de In documentSet
                              Join di In documentInstrumentSet
                              On de.DocumentId Equals di.DocumentId
                              Where di.IsPrimary
                              Select Document = de, Instrument = di

                ' A start date alone matches that exact recorded date, and both dates give an
                ' inclusive range. An end date alone applies no date filter at all.
                If criteria.StartDateRecorded.HasValue AndAlso Not criteria.EndDateRecorded.HasValue Then
                    repDocQ = repDocQ.Where(Function(item) item.Document.DateRecorded.HasValue AndAlso item.Document.DateRecorded.Value = criteria.StartDateRecorded.Value)
                ElseIf criteria.StartDateRecorded.HasValue AndAlso criteria.EndDateRecorded.HasValue Then
                    repDocQ = repDocQ.Where(Function(item) item.Document.DateRecorded.HasValue AndAlso item.Document.DateRecorded.Value >= criteria.StartDateRecorded.Value AndAlso
                                                item.Document.DateRecorded.Value <= criteria.EndDateRecorded.Value)
                End If

                ' Document numbers are compared as strings, so a start of "100" also admits "99",
                ' because "9" sorts after "1".
                If Not String.IsNullOrWhiteSpace(criteria.StartDocumentNumber) Then _
                    repDocQ = repDocQ.Where(Function(item) item.Document.DocumentNumber >= criteria.StartDocumentNumber)

                If Not String.IsNullOrWhiteSpace(criteria.EndDocumentNumber) Then _
                    repDocQ = repDocQ.Where(Function(item) item.Document.DocumentNumber <= criteria.EndDocumentNumber)

                ' DepartmentIds must not be Nothing; an empty list means no department filter.
                If criteria.DepartmentIds.Count > 0 Then _
                        repDocQ = repDocQ.Where(Function(item) criteria.DepartmentIds.Contains(item.Document.DepartmentId.Value))

                If Not String.IsNullOrEmpty(criteria.Book) Then _
                    repDocQ = repDocQ.Where(Function(item) item.Instrument.Book = criteria.Book)

                If criteria.InstrumentId.HasValue Then _
                    repDocQ = repDocQ.Where(Function(item) item.Instrument.InstrumentId = criteria.InstrumentId.Value)

                ' The query runs here, and the returned entities stay tracked by the context,
                ' which is how SaveChanges below writes the new dates.
                documents = (From item In repDocQ Select item.Document).ToList

                ' These IDs are captured before the list is cleared, and they drive the image
                ' batches later.
                failedDocuments = documents.Select(Function(x) x.DocumentId).ToList()

                ' With CountOnly, the entities are still returned, but nothing is written.
                If Not criteria.CountOnly Then
                    documents.ForEach(Sub(document) document.ModifiedDate = now)
                    context.SaveChanges()
                End If

                result.Documents.AddRange(documents)
                documents.Clear()
            End Using

            ' If the images are required then get them.
            If criteria.IncludeImages Then
                Dim documentIds As New List(Of Integer)
                Dim documentsCount As Integer = failedDocuments.Count
                Dim index As Integer = 0
                Dim subDocumentIds As New List(Of Integer)

                ' Get the document IDs from the documents collection.
                documentIds.AddRange(failedDocuments)

                ' For example, 6000 IDs give batches of 2500, 2500 and 1000, and index reaches
                ' 6000 to end the loop. With no documents, the loop never runs.
                While index < documentsCount
                    ' Get 2500 document IDs at a time.
                    subDocumentIds = documentIds.Take(2500).ToList()

                    index += subDocumentIds.Count
                    ' Dropping the consumed IDs makes the next Take return the following batch.
                    documentIds.RemoveRange(0, subDocumentIds.Count)

                    ' A new context per batch limits tracked images to one batch of 2500 IDs and
                    ' saves each batch separately.
                    Using context As New DocuProDataContext(_connectionString)
                        Dim imageSet As DbSet(Of ImageEntity) = context.ImageEntities

                        Dim imageQuery As IQueryable(Of ImageEntity) =
                            From ie In imageSet
                            Where subDocumentIds.Contains(ie.DocumentId.Value)
                            Select ie

                        images = imageQuery.ToList()

                        If Not criteria.CountOnly Then
                            images.ForEach(Sub(image) image.ModifiedDate = now)
                            context.SaveChanges()
                        End If

                        result.Images.AddRange(images)

                        images.Clear()
                    End Using
                End While

                subDocumentIds.Clear()
            End If

            failedDocuments.Clear()

            Return result
        End Function
    End Class
End Namespace
