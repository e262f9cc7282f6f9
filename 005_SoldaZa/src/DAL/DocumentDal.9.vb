' Provides document data access for the partial DocumentDal class, each method opening its own
' DocuProDataContext on _connectionString and disposing it before returning. It looks up the
' nearest earlier document by padded document number and lists image type ids flagged private or
' named extra. It also builds document grid rows in two stages. First the grid query runs, in
' batches of 1000 ids when the id filter is larger. Then indexed-by user, parcels, parties and
' legals are fetched in bulk from other DAL classes for the sorted result ids and attached to each
' row by DocumentId.
Imports DocuPro.Security
Imports DocuProCommon.Comparisons
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports BrateNoEntityFrameworkExtensions
Imports SoldaZa.Data
Imports MoreLinq
Imports EntityFramework.BulkInsert.Extensions
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports DocuProCommon

Namespace DAL

    Partial Public Class DocumentDal

        ''' <summary>
        ''' Returns the id of the document with the highest padded number below the given one,
        ''' optionally limited by department and recorded date, or 0 when none matches.
        ''' </summary>
        Public Function GetPreviousDocumentIdByDocumentNumber(criteria As PreviousDocumentCriteria) As Integer

            ' Leading zeros make the string comparison follow numeric order, so "99" (…0099) sorts
            ' below "123" (…0123) when DocumentNumberPadded is padded the same way.
            Dim currentDocumentNumber = criteria.CurrentDocumentNumber.PadLeft(20, "0"c)

            Dim previousDocument As DocumentEntity

            Using context As New DocuProDataContext(_connectionString)
                ' Descending order puts the nearest lower number first, so FirstOrDefault picks
                ' it.
                Dim whereQuery = From document In context.DocumentEntities
                                 Where document.DocumentNumberPadded < currentDocumentNumber
                                 Order By document.DocumentNumberPadded Descending
                                 Select document

                ' The department filter is added only when DepartmentId has a value that converts
                ' to True, that is a non-zero id.
                If criteria.DepartmentId IsNot Nothing AndAlso criteria.DepartmentId Then
                    whereQuery = whereQuery.Where(Function(result) result.DepartmentId = criteria.DepartmentId)
                End If

                If criteria.RecordDateTime IsNot Nothing Then
                    ' Documents with no recorded date are excluded whenever a record date is
                    ' given, and the bound is inclusive.
                    whereQuery = whereQuery.Where(Function(result) result.DateRecorded IsNot Nothing AndAlso result.DateRecorded <= criteria.RecordDateTime)
                End If

                previousDocument = whereQuery.FirstOrDefault

            End Using

            ' A missing match is reported as 0 rather than Nothing.
            Dim previousDocumentId = If(previousDocument Is Nothing, 0, previousDocument.DocumentId)

            Return previousDocumentId

        End Function

        ''' <summary>
        ''' Returns the ids of every image type flagged IsPrivate; the list is empty when none are.
        ''' </summary>
        Public Function GetPrivateImageTypeIds() As List(Of Integer)

            Dim result As List(Of Integer)

            Using context As New DocuProDataContext(_connectionString)
                Dim imageTypeIdsQuery = From imageType In context.ImageTypeEntities
                                        Where imageType.IsPrivate
                                        Select imageType.ImageTypeId
                result = imageTypeIdsQuery.ToList
            End Using

            Return result

        End Function

        Public Function GetExtraImageTypeIds() As List(Of Integer)

            Dim result As List(Of Integer)

            'Not specifying a department, just getting ids for extra
            Using context As New DocuProDataContext(_connectionString)
                ' Uppercasing the name makes the match case-insensitive, so "Extra" and "extra"
                ' both count. Several ids can come back, one per matching image type.
                Dim imageTypeIdsQuery = From imageType In context.ImageTypeEntities
                                        Where imageType.Name.ToUpper().Equals("EXTRA")
                                        Select imageType.ImageTypeId
                result = imageTypeIdsQuery.ToList
            End Using

            Return result

        End Function

        ''' <summary>
        ''' Builds grid rows from the search criteria, then fills IndexedBy, AssessorNumber,
        ''' Parcels, Parties and Legals from related data.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccess)>
        Public Function GetDocumentsForDocumentGrids(criteria As DocumentSearchCriteria(Of DocumentsGridDocumentQueryableItem)) As List(Of DocumentsGridDocument)

            ' Receives the rows from every run of the grid query, across all batches.
            Dim results = New List(Of Object)

            ' Batches id filters over 1000 into runs of 1000, so 2500 ids give batches of 1000,
            ' 1000 and 500. The batches are taken from a copy, so the caller's list keeps its ids;
            ' afterwards the criteria filter holds only the last batch.
            If criteria.DocumentIdsFilter IsNot Nothing AndAlso Not criteria.DocumentIdsFilter.Any = False AndAlso Not criteria.DocumentIdsFilter.Count <= 1000 Then
                ' The count is taken once, and the loop stops after that many ids have been sent
                ' in batches.
                Dim docIdcount = criteria.DocumentIdsFilter.Count
                Dim runningCount = 0
                Dim data = criteria.DocumentIdsFilter.ToList
                While runningCount < docIdcount
                    criteria.DocumentIdsFilter = data.Take(1000).ToList
                    runningCount += criteria.DocumentIdsFilter.Count
                    data.RemoveRange(0, criteria.DocumentIdsFilter.Count)
                    _RunDocumentsForDocumentsGridQuery(criteria, results)
                End While
            Else
                _RunDocumentsForDocumentsGridQuery(criteria, results)
            End If
            ' Converts each collected item to DocumentsGridDocument for the enrichment below.
            Dim returnedResults = results.Select(Function(document As DocumentsGridDocument) document).ToList()

            ' The ids are sorted ascending and reused as the filter for all four related lookups,
            ' so each lookup costs one call instead of one per document.
            Dim orderedDocumentIds = returnedResults.Select(Function(document As DocumentsGridDocument) document.DocumentId) _
                                                    .OrderBy(Function(result As Integer) result) _
                                                    .ToList

            Dim eventLogAccess As New EventLogDal(_connectionString)

            Dim partyAccess As New PartyDal(_connectionString)

            Dim assessorNumberAccess As New AssessorNumberDal(_connectionString)

            Dim legalsAccess As New LegalsDal(_connectionString)

            ' Records Conveyed Date 2.0 (RC)
            Dim recordedConveyedDates = eventLogAccess.GetEventLogsIndexedByRecordsForDocumentIds(orderedDocumentIds, WorkflowTaskKeys.RecordConveyed)

            Dim numberCriteria = New AssessorNumberCriteria()

            numberCriteria.DocumentIDFilters = orderedDocumentIds

            ' Duplicate assessor numbers are kept, so a document may list the same number more
            ' than once in Parcels.
            numberCriteria.IncludeDuplicates = True

            Dim assessorNumbers = assessorNumberAccess.GetAssessorNumbersByDocumentId(numberCriteria)

            Dim parties = partyAccess.GetPartiesByDocumentIdForDocumentsGridDetailItem(orderedDocumentIds)

            ' Get sort legal
            Dim legalCriteria = New LegalsCriteria
            legalCriteria.DocumentIdFilter = orderedDocumentIds
            ' Only legals with a sort order of at least 1 are loaded.
            legalCriteria.MinSortOrder = 1
            Dim allLegals = legalsAccess.GetLegalsByDocumentId(legalCriteria)

            For Each document In returnedResults

                ' The lambdas below capture this local instead of the loop variable.
                Dim source = document

                ' Records Conveyed Date 2.0 (RC)
                Dim source1 = recordedConveyedDates.FirstOrDefault(Function(result) result.DocumentId = source.DocumentId)
                If source1 IsNot Nothing Then
                    document.IndexedBy = source1.IndexedByUsername
                End If

                Dim parcels = assessorNumbers.Where(Function(parcel) parcel.DocumentId = source.DocumentId).ToList()
                If parcels.Count > 0 Then
                    ' The lowest Number, in the ordering of its type, becomes the displayed
                    ' assessor number. For example, numbers "200" and "150" give "150".
                    document.AssessorNumber = parcels.OrderBy(Function(parcel) parcel.Number).First.Number
                    document.Parcels = parcels.Where(Function(parcel) parcel.DocumentId = document.DocumentId).ToList
                End If

                Dim parties1 = parties.Where(Function(result) result.DocumentId = source.DocumentId).ToList()
                ' Parties and Legals are set only when matches exist, so a document without any
                ' keeps the values it came back with.
                If parties1.Count > 0 Then
                    document.Parties = parties1
                End If

                Dim legals = allLegals.Where(Function(result) result.DocumentId = source.DocumentId).ToList
                If legals.Count > 0 Then
                    document.Legals = legals
                End If

            Next

            Return returnedResults
        End Function

    End Class

End Namespace
