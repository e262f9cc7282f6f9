' Reads report-definition metadata, deletes report subdefinitions, counts recorded documents for
' an auto-index audit and lists auto-indexed legal item ids. Each method opens its own data
' context on _connectionString and disposes it before returning, so calls share no state and need
' no particular order.
Imports System.Data.SqlClient
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Core.DateFilter
Imports DocuProCommon.Data.DocumentSearching
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Reports.Criteria
Imports DocuProCommon.Reports.ResultItems
Imports DocuProCommon.Sorting.InstrumentSorting
Imports SoldaZa.Data
Imports DocuProSecurityUtilities


Namespace DAL
    Partial Public Class ReportsDal

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnusedReportingCode)>
        Public Function GetReportTypeForReportDefinition(reportDefinitionId As Integer) As ReportTypes

            Using context = New DocuProDataContext(_connectionString)

                ' SingleOrDefault throws if more than one definition has this id; if none has it,
                ' the result converts to the enum's zero value rather than failing.
                Return CType(context _
                    .ReportDefinitionEntities _
                    .Where(Function(reportDefinitionEntity) reportDefinitionEntity.ReportDefinitionId = reportDefinitionId) _
                    .Select(Function(reportDefinitionEntity) reportDefinitionEntity.ReportType) _
                    .SingleOrDefault(), ReportTypes)
            End Using
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnusedReportingCode Or ExcludeFromCodeCoverageReasons.DatabaseDependent)>
        Public Sub RemoveSubdefinitionRecordsForReport(subDefinitionIdsToRemove As List(Of Integer))
            Using context = New DocuProDataContext(_connectionString)
                ' Contains on the id list is evaluated as a set-membership test in the query; ids
                ' with no matching row are ignored, and an empty list removes nothing.
                Dim reportSubdefinitions = (From entity In context.ReportSubDefinitionEntities
                                             Where subDefinitionIdsToRemove.Contains(entity.ReportSubDefinitionID)
                                             Select entity).ToList()
                ' RemoveRange only marks the rows; nothing is deleted until SaveChanges runs.
                context.ReportSubDefinitionEntities.RemoveRange(reportSubdefinitions)
                context.SaveChanges()
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnusedReportingCode Or ExcludeFromCodeCoverageReasons.DatabaseDependent Or ExcludeFromCodeCoverageReasons.ComplexQuery)>
        Public Function GetRecordedDocumentCount(criteria As AutoIndexAuditReportCriteria) As Integer
            ' The filter values are copied to a plain list so the query can test membership
            ' against it.
            Dim instrumentGroupFilters = criteria.InstrumentGroupFilters.Select(Function(x) x.Value).ToList()
            Using context = New DocuProDataContext(_connectionString)
                ' The date range excludes StartDate and includes EndDate, and only primary
                ' instruments count. The left join to instrument groups yields one row per group,
                ' so with no filters a document whose primary instrument is in two groups counts
                ' twice, and one in no group counts once.
                Return (From documents In context.DocumentEntities
                                    Join docInstruments In context.DocumentInstrumentEntities On documents.DocumentId Equals docInstruments.DocumentId
                                    From instrumentGroups In context.InstrumentGroupInstrumentEntities.Where(Function(igi) igi.InstrumentId = docInstruments.InstrumentId).DefaultIfEmpty()
                                    Where documents.DateRecorded > criteria.StartDate And documents.DateRecorded <= criteria.EndDate And docInstruments.IsPrimary And (instrumentGroupFilters.Count = 0 OrElse instrumentGroupFilters.Contains(instrumentGroups.InstrumentGroupId))).Count()
            End Using
        End Function

        Public Function GetAutoIndexedLegalItemIds(documentId As Long) As List(Of Integer?)
            Using context = New DocuProDataContext(_connectionString)
                ' Distinct does not keep the earlier Order By, so the ids are sorted again after
                ' de-duplication.
                Return (From autoIndexing In context.AutoIndexFieldEntryEntities
                                  Where autoIndexing.DocumentID = documentId And autoIndexing.FieldName.StartsWith("legal")
                                  Order By autoIndexing.ItemID
                                  Select autoIndexing.ItemID).Distinct().OrderBy(Function(itemId) itemId).ToList()
            End Using
        End Function

    End Class
End Namespace
