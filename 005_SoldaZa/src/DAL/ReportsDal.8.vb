' Loads the legal descriptions and the parties of a set of document ids, splitting the ids into
' batches of at most 1000 for each query's Contains list. Legals are read in one data context by a
' loop that works through a copy of the ids. Parties are read by handing a per-batch query to
' ForEachThousandDocuments, together with the connection string and the ids. Each batch's rows are
' appended in batch order.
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

            ' One context serves every batch. With no ids, the loop never runs and an empty list
            ' comes back.
            Using _ctx = New DocuProDataContext(_connectionString)
                Dim CollectedIds As List(Of Integer)
                Dim curStartIndex = 0
                Dim docIds As New List(Of Integer)
                ' The count is taken before the working copy shrinks. For 2500 ids, curStartIndex
                ' goes 1000, 2000, 2500, and the loop then stops.
                Dim totalCount = documentIds.Count
                ' The ids are copied so that RemoveRange consumes the copy, never the caller's
                ' list.
                docIds.AddRange(documentIds)
                While curStartIndex < totalCount
                    CollectedIds = docIds.Take(1000).ToList()
                    curStartIndex += CollectedIds.Count
                    ' Dropping the ids just taken makes the next Take(1000) return the following
                    ' batch.
                    docIds.RemoveRange(0, CollectedIds.Count)

                    ' Every legal of each document is kept, in SortOrder. An id repeated across
                    ' batches yields its legals twice.
                    results.AddRange(_ctx.LegalEntities _
                                         .Where(Function(legalEntity) CollectedIds.Contains(legalEntity.DocumentId.Value)) _
                                         .OrderBy(Function(legalEntity) legalEntity.SortOrder.Value) _
                                         .Select(Function(legalEntity) legalEntity) _
                                         .Include(Function(legal) legal.SubdivisionEntity) _
                                         .Include(Function(legal) legal.CityEntity) _
                                         .ToList())

                End While
            End Using

            ' SortOrder ordering holds only within a batch; across batches, legals follow batch
            ' order. Each legal arrives with its subdivision and city loaded.
            Return results
        End Function

        ''' <summary>
        ''' The parties of the given documents, in batches of at most 1000 ids, ordered by document,
        ''' party type and sort order.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
        Private Function _GetPartiesForDocuments(documentIds As List(Of Integer)) As List(Of PT55Party)
            ' The lambda gets a context and the current batch of ids. It returns that batch's
            ' query, which turns each party row into a PT55Party carrying its document id, name,
            ' type and sort order.
            Return ForEachThousandDocuments(_connectionString, documentIds, Function(_ctx, collectedIds)
                    Return From partyEntity In _ctx.PartyEntities
                           Where collectedIds.Contains(partyEntity.DocumentId.Value)
                           Order By partyEntity.DocumentId, partyEntity.PartyType, partyEntity.SortOrder
                           Select New PT55Party With {
                               .DocumentID = partyEntity.DocumentId.Value,
                               .PartyName = partyEntity.PartyName,
                               .Type = partyEntity.PartyType,
                               .Sort = partyEntity.SortOrder}
                End Function)
        End Function

    End Class

End Namespace
