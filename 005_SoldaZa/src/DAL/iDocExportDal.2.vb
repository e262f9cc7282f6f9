' Loads assessor numbers and collateral details for a caller-supplied list of document ids,
' reading from the database in batches of at most 1000 ids. Each method copies the ids into a
' working list and removes each batch from its front as it runs that batch as a Contains filter.
' It then runs the query and appends the rows after dropping duplicate keys within that batch.
' Assessor rows are re-sorted once all batches are loaded, while collateral rows keep their
' per-batch order. Each method opens and disposes its own data context.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports DocuPro.Caching
Imports DocuPro.Enums
Imports DocuPro.Linq
Imports DocuPro.Linq.LinqKit
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.iDocSort
Imports DocuProCommon.iDocSync
Imports SoldaZa.Data
Imports MoreLinq
Imports Document = DocuProCommon.Entities.Document
Imports OutputFileTemplate = DocuProCommon.Entities.OutputFileTemplate

Namespace DAL
    Partial Public Class iDocExportDal

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ComplexLinqStatement)>
        Public Function GetAssessorNumbersForDocuments(documentIds As List(Of Integer)) As List(Of DocumentAssessor)
            Dim listOfAssessors As List(Of DocumentAssessor)
            Dim assessorNumberInformation As New List(Of DocumentAssessor)

            Using db = New DocuProDataContext(_connectionString)
                Dim numberOfDocumentsLeft = documentIds.Count
                Dim currentQueryIndex = 0

                Dim thousandDocumentsList As New List(Of Integer)
                ' The copy is what RemoveRange shrinks, so the caller's list is left unchanged.
                thousandDocumentsList.AddRange(documentIds)

                ' The index counts ids already queried, so 2500 ids give batches of 1000, 1000 and
                ' 500, ending at 2500. An empty list skips the loop and returns an empty result.
                While currentQueryIndex < numberOfDocumentsLeft
                    ' Capping the batch keeps each translated IN list to at most 1000 values.
                    Dim thousandDocuments = thousandDocumentsList.Take(1000).ToList()
                    currentQueryIndex += thousandDocuments.Count
                    thousandDocumentsList.RemoveRange(0, thousandDocuments.Count)

                    Dim documentAssessors = _
                        (From number In db.AssessorNumberEntities
                         Where thousandDocuments.Contains(number.DocumentId)
                         Order By number.DocumentId, number.Sort
                         Select New DocumentAssessor With {
                             .AssessorId = number.AssessorId,
                             .DocumentId = number.DocumentId,
                             .Number = number.AssessorNumber1,
                             .Sort = number.Sort.ToString()
                         })
                    ' ToList runs the query, then DistinctBy keeps the first row per AssessorId in
                    ' this batch only. Because rows are ordered by DocumentId, an assessor shared
                    ' by documents 5 and 9 stays only on 5. The same assessor in a later batch is
                    ' added again.
                    assessorNumberInformation.AddRange(documentAssessors.ToList.DistinctBy(Function(item) item.AssessorId))
                End While
            End Using

            ' Sort is text by this point, so ThenBy compares it as a number: "2" sorts before "10".
            ' This ordering spans all batches.
            listOfAssessors = assessorNumberInformation.OrderBy(Function(item) item.DocumentId).ThenBy(Function(item) CInt(item.Sort)).ToList()

            Return listOfAssessors
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ComplexLinqStatement)>
        Public Function GetCollateralInformationForDocuments(documentIds As List(Of Integer)) As List(Of DocumentCollateral)
            Dim collateralInformation As New List(Of DocumentCollateral)

            Using db = New DocuProDataContext(_connectionString)

                Dim numberOfDocumentsLeft = documentIds.Count
                Dim currentQueryIndex = 0

                Dim thousandDocumentsList As New List(Of Integer)
                thousandDocumentsList.AddRange(documentIds)

                While currentQueryIndex < numberOfDocumentsLeft
                    Dim thousandDocuments = thousandDocumentsList.Take(1000).ToList()
                    currentQueryIndex += thousandDocuments.Count
                    thousandDocumentsList.RemoveRange(0, thousandDocuments.Count)

                    Dim relatedCollateral = _
                        From collateralResult In db.CollateralEntities
                        Where collateralResult.DocumentId.HasValue AndAlso thousandDocuments.Contains(collateralResult.DocumentId)
                        Order By collateralResult.DocumentId
                        Select New DocumentCollateral With {
                            .CollateralId = collateralResult.CollateralId,
                            .DocumentId = collateralResult.DocumentId.Value,
                            .Make = collateralResult.Make,
                            .Notes = collateralResult.Notes,
                            .Year = collateralResult.Year,
                            .VIN = collateralResult.VIN
                        }
                    ' Duplicates by CollateralId are removed only within this batch, keeping the
                    ' row with the lowest DocumentId.
                    collateralInformation.AddRange(relatedCollateral.ToList().DistinctBy(Function(item) item.CollateralId))
                End While
            End Using

            ' Rows are ordered by DocumentId only within each batch, and batches follow the
            ' caller's id order.
            Return collateralInformation
        End Function

    End Class
End Namespace
