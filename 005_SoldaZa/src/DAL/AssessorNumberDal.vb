' Reads assessor number rows through DocuProDataContext, either as a single assessor ID for one
' number on one document or as a list for many document IDs. Each call opens and disposes its own
' context using the connection string fixed at construction. The list query runs in batches, then
' optionally drops blank numbers and removes repeats by number.
Imports System.Data.Entity
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports System.Data.Entity.Core.Objects
Imports System.Data.SqlClient
Imports System.Diagnostics.CodeAnalysis
Imports SoldaZa.Data
Imports MoreLinq

Namespace DAL
Public Class AssessorNumberDal

    Private ReadOnly _connectionString As String
    <ExcludeFromCodeCoverage>
    Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub
    <ExcludeFromCodeCoverage>
    Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    Public Function GetAssessorNumberID(ByVal assessorNumber As String, ByVal documentId As Integer) As Integer

        Using ctx = New DocuProDataContext(_connectionString)

            ' Gives the AssessorId of the first matching row, or 0 (the Integer default) when no
            ' row matches, so callers cannot tell "not found" from an ID of 0.
            Return (From ane In ctx.AssessorNumberEntities
                    Where ane.DocumentId = documentId And ane.AssessorNumber1 = assessorNumber
                    ).Select(Function(ane) ane.AssessorId).FirstOrDefault()


        End Using

    End Function

    ''' <summary>
    ''' Returns a list of assessor numbers. If nothing matches the filter, then returns an empty list.
    ''' </summary>
    ''' <param name="criteria">Documentid to search on/ </param>
    ''' <returns>List of Assessor Number objects.</returns>
    Public Function GetAssessorNumbersByDocumentId(ByVal criteria As AssessorNumberCriteria) As List(Of AssessorNumber)

        Dim assessorList = New List(Of AssessorNumber)()

        Using ctx = New DocuProDataContext(_connectionString)

            Dim docIdList = New List(Of Integer)()
            ' The count is taken before copying, and only the copy is consumed below, so
            ' criteria.DocumentIDFilters is left unchanged.
            Dim loopCount = criteria.DocumentIDFilters.Count
            Dim docCnt As Integer = 0
            docIdList.AddRange(criteria.DocumentIDFilters)

            'break the doc list into chunks of 1,000 so SQL doesn't pop.
            While docCnt < loopCount

                ' For 2,500 IDs the batches are 1,000, 1,000 and 500, and the loop ends when
                ' docCnt reaches 2,500. An empty filter list skips the loop and returns an empty
                ' list.
                Dim shortList = docIdList.Take(1000).ToList()

                docCnt += shortList.Count
                docIdList.RemoveRange(0, shortList.Count)

                ' Each batch is a separate query, so the ordering by document and Sort holds only
                ' within a batch. Batches are appended in filter-list order.
                Dim resultList = (From number As AssessorNumberEntity In ctx.AssessorNumberEntities
                                  Where shortList.Contains(number.DocumentId)
                                  Order By number.DocumentId, number.Sort
                                  Select number.DocumentId, number.AssessorNumber1, number.AssessorId)

                ' Filter out null records.
                If criteria.FilterOutBlankAssessorNumber1Records Then

                    resultList = resultList.Where(Function(assessorNumber) assessorNumber.AssessorNumber1 <> String.Empty)

                End If

                'Map fields from anonymous type to Data Object.
                Dim resultAssessorList = resultList.Select(Function(assessor) New AssessorNumber() With {
                                                        .AssessorId = assessor.AssessorId,
                                                        .DocumentId = assessor.DocumentId,
                                                        .Number = assessor.AssessorNumber1}).ToList()
                assessorList.AddRange(resultAssessorList)

            End While

            ' Remove duplicates.
            If Not criteria.IncludeDuplicates Then
                ' DistinctBy keeps the first row seen for each Number, so the earliest batch and
                ' document win. Rows for different documents that share a number collapse to one.
                assessorList = assessorList.DistinctBy(Function(result) result.Number).ToList()
            End If

        End Using

        ' The list is never Nothing.
        Return assessorList

    End Function

End Class
End Namespace
