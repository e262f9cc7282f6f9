Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects
Imports System.Globalization.CultureInfo
Imports System.Linq.Expressions
Imports DocuProCommon.Classes.Reports
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Core.Validators
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.HelperClasses
Imports DocuProCommon.ReceiptFormAndSourceDetection.Forms
Imports DocuProCommon.ReportCriteriaForms
Imports DocuProCommon.Reports.POCO
Imports SoldaZa.Data
Imports SoldaZa.Mappers
Imports DocuProSecUtil
Imports MoreLinq

Namespace DAL

    Partial Public Class ReportsDal

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ExplicitlyExpressedByDeveloper)>
        Public Function _GetLegalsForDocuments(documentIds As List(Of Integer)) As List(Of LegalEntity)
            Dim results As New List(Of LegalEntity)

            Using _ctx = New DocuProDataContext(_connectionString)
                Dim CollectedIds As List(Of Integer)
                Dim curStartIndex = 0
                Dim docIds As New List(Of Integer)
                Dim totalCount = documentIds.Count
                ' Work on a copy so RemoveRange never shrinks the caller's list.
                docIds.AddRange(documentIds)
                ' Empty input runs no query and returns an empty list.
                While curStartIndex < totalCount
                    ' Batches of at most 1000 bound the Contains list; 2500 ids give 1000, 1000,
                    ' 500.
                    CollectedIds = docIds.Take(1000).ToList()
                    curStartIndex += CollectedIds.Count
                    docIds.RemoveRange(0, CollectedIds.Count)

                    ' DistinctBy runs in memory on the sorted query results, so each document
                    ' keeps its legal with the lowest SortOrder. Duplicates are removed only
                    ' within a batch, so an id repeated across batches yields two entries.
                    results.AddRange(_ctx.LegalEntities _
                                         .Where(Function(legalEntity) CollectedIds.Contains(legalEntity.DocumentId.Value)) _
                                         .OrderBy(Function(legalEntity) legalEntity.SortOrder.Value) _
                                         .Select(Function(legalEntity) legalEntity) _
                                         .Include(Function(legal) legal.SubdivisionEntity) _
                                         .Include(Function(legal) legal.CityEntity) _
                                         .DistinctBy(Function(legalEntity) legalEntity.DocumentId.Value).ToList())

                End While
            End Using

            Return results
        End Function

    End Class

End Namespace
