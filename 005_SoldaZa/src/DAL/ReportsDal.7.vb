Imports DocuProCommon.Core.Extensions
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports DocuProCommon.Models
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Imports DocuProCommon.Reports.POCO
Imports DocuProCommon.Extensions
Imports SoldaZa.Extensions
Imports SoldaZa.SQL
Imports DocuProCommon.ModelComparers
Imports System.Data.Entity.Core.Objects
Imports System.Transactions
Imports EntityFramework.BulkInsert.Extensions
Imports DocuProCommon.ListBy
Imports DocuProCommon.Core.Transpose
Imports DocuProCommon.Models.Reports
Imports MoreLinq
Imports DocuProCommon.Core.Attributes
Imports SoldaZa.DAL.DALHelpers
Imports DocuProCommon.Data.Models
Imports DocuProCommon.Core.Helpers


Namespace DAL
    Partial Public Class ReportsDal

#Region "Properties"

        ''' <summary>
        ''' PartyName given to a placeholder party that stands in for OtherGrantor or OtherGrantee
        ''' when a document has more than two parties of that type, so the report shows this text
        ''' instead of a second name.
        ''' </summary>
        Private Const more_pt55_parties_message As String = "[More...see attachment]"

#End Region

#Region "PRIVATE methods"
        ''' <summary>
        ''' Fetches the parties for every input document in one call and rebuilds each row with
        ''' Parties, the primary and other grantor and grantee, and all scalar fields and Legals
        ''' copied over. A primary party is the one of its type with Sort 1, and SingleOrDefault
        ''' throws if two parties share that type and Sort 1. The other-party rule counts parties of
        ''' the type: with exactly 2 it picks the one with Sort 2 (Nothing if neither has Sort 2),
        ''' with 3 or more it uses the placeholder party, and with 0 or 1 it is Nothing. For
        ''' example, three grantors give OtherGrantor the "[More...see attachment]" name.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.MovedToReportsDAL)>
        Private Function _LoadPT55Parties(tempResults As List(Of PT55IntermediaryResult)) As List(Of PT55IntermediaryResult)
            ' All DocumentIds are gathered so parties come back from one lookup rather than one
            ' per document; duplicate ids in the input are passed on as they are.
            Dim foundParties = _GetPartiesForDocuments(tempResults.Select(Function(item) item.DocumentId).ToList)

            ' The join yields one row per matching party, or a single row when a document has
            ' none, and DistinctBy keeps the first row per DocumentId. Every row for a document is
            ' built from the same group, so nothing is lost. A document with no parties gets empty
            ' Parties and no primary grantor or grantee.
            Dim results = (From tempResult In tempResults
                    Group Join party In foundParties On tempResult.DocumentId Equals party.DocumentID Into partiesGroup = Group
                    From partyEntity In partiesGroup.DefaultIfEmpty
                    Select New PT55IntermediaryResult With {
                    .DocumentId = tempResult.DocumentId,
                    .DocumentNumber = tempResult.DocumentNumber,
                    .RecordDateTime = tempResult.RecordDateTime,
                    .Book = tempResult.Book,
                    .Page = tempResult.Page,
                    .SequenceNumber = tempResult.SequenceNumber,
                    .ParcelNumber = tempResult.ParcelNumber,
                    .RNNumber = tempResult.RNNumber,
                    .ExemptionNumber = tempResult.ExemptionNumber,
                    .Memo = tempResult.Memo,
                    .Notes = tempResult.Notes,
                    .InstrumentName = tempResult.InstrumentName,
                    .Consideration = tempResult.Consideration,
                    .DocumentDate = tempResult.DocumentDate,
                    .TransferFee = tempResult.TransferFee,
                    .Legals = tempResult.Legals,
                    .Parties = partiesGroup,
                    .PrimaryGrantor = partiesGroup.SingleOrDefault(Function(party) party.Type = PartyTypes.Grantor AndAlso party.Sort = 1),
                    .PrimaryGrantee = partiesGroup.SingleOrDefault(Function(party) party.Type = PartyTypes.Grantee AndAlso party.Sort = 1),
                    .OtherGrantor = If(partiesGroup.Where(Function(item) item.Type = PartyTypes.Grantor).Count() <> 2, If(partiesGroup.Where(Function(item) item.Type = PartyTypes.Grantor).Count() <= 2, Nothing, New PT55Party With {
                        .PartyName = more_pt55_parties_message
                    }), partiesGroup.SingleOrDefault(Function(party) party.Type = PartyTypes.Grantor AndAlso party.Sort = 2)),
                    .OtherGrantee = If(partiesGroup.Where(Function(item) item.Type = PartyTypes.Grantee).Count() <> 2, If(partiesGroup.Where(Function(item) item.Type = PartyTypes.Grantee).Count() <= 2, Nothing, New PT55Party With {
                        .PartyName = more_pt55_parties_message
                    }), partiesGroup.SingleOrDefault(Function(party) party.Type = PartyTypes.Grantee AndAlso party.Sort = 2))
                }).DistinctBy(Function(item) item.DocumentId).ToList

            ' A new list with one row per distinct DocumentId, in input order because Group Join
            ' keeps the outer order and DistinctBy keeps first occurrences; the input rows are not
            ' changed.
            Return results
        End Function

        ''' <summary>
        ''' Fetches the legals for every input document and rebuilds each row with Legals set,
        ''' copying the scalar fields. Parties, PrimaryGrantor, PrimaryGrantee, OtherGrantor and
        ''' OtherGrantee are not copied, so they come back at their defaults. When both loaders are
        ''' used, this one must run before _LoadPT55Parties, which does copy Legals.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.MovedToReportsDAL)>
        Private Function _LoadPT55Legals(tempResults As List(Of PT55IntermediaryResult)) As List(Of PT55IntermediaryResult)
            ' The ids are sorted ascending before the lookup; the join below matches by
            ' DocumentId, so its result does not depend on this order.
            Dim foundLegals = _GetLegalsForDocuments(tempResults.Select(Function(item) item.DocumentId).OrderBy(Function(legal) legal).ToList)

            ' Legals are ordered by SortOrder before the join so each document's group keeps that
            ' order. Reading .Value needs every legal to have a SortOrder.
            Dim results = (From tempResult In tempResults
                    Group Join legal In foundLegals.OrderBy(Function(x) x.SortOrder.Value) On tempResult.DocumentId Equals legal.DocumentId Into legalsGroup = Group
                    From legalEntity In legalsGroup.DefaultIfEmpty
                    Select New PT55IntermediaryResult With {
                    .DocumentId = tempResult.DocumentId,
                    .DocumentNumber = tempResult.DocumentNumber,
                    .RecordDateTime = tempResult.RecordDateTime,
                    .Book = tempResult.Book,
                    .Page = tempResult.Page,
                    .SequenceNumber = tempResult.SequenceNumber,
                    .ParcelNumber = tempResult.ParcelNumber,
                    .RNNumber = tempResult.RNNumber,
                    .ExemptionNumber = tempResult.ExemptionNumber,
                    .Memo = tempResult.Memo,
                    .Notes = tempResult.Notes,
                    .InstrumentName = tempResult.InstrumentName,
                    .Consideration = tempResult.Consideration,
                    .DocumentDate = tempResult.DocumentDate,
                    .TransferFee = tempResult.TransferFee,
                    .Legals = legalsGroup
                }).DistinctBy(Function(item) item.DocumentId).ToList

            ' Same shape as the parties result: one row per distinct DocumentId in input order,
            ' with an empty Legals group for documents that have no legals.
            Return results
        End Function

#End Region

    End Class
End Namespace
