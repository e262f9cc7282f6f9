' Fills text fields of report rows for the partial ReportsDal data-access class. For the
' grantee-grantor index, the distinct document IDs of the report items are used to fetch
' collaterals. These are grouped per document in chunks and formatted into one semicolon-separated
' string by _SetIndexReportCollateral. That string is then written onto every item sharing the
' document ID. Business registration owner entities are mapped one to one into renewal report
' owner items, with name and phone passed through formatting helpers.
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports System.Text.RegularExpressions
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Reports.POCO
Imports SoldaZa.DAL.Extensions
Imports MoreLinq

Namespace DAL
Partial Public Class ReportsDal

#Region "Private Methods"

#Region "Grantee-Grantor Index"

    ''' <summary>
    ''' Loads and sets collaterals for the grantee-grantor index report.
    ''' </summary>
    ''' <param name="reportItems">The list of report items to set collaterals.</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.CannotBeUnitTested)>
    Private Sub _LoadCollateralsForGranteeGrantorIndexReport(ByRef reportItems As List(Of IndexReportItem))

        'Get collaterals
        Dim documentIDs = reportItems.Select(Function(item) item.DocumentID).Distinct().ToList()
        ' Collaterals are requested once for the whole distinct ID list, and the loop below only
        ' groups them per document.
        Dim collaterals = Me._GetCollateralsByDocumentID(documentIDs)

        'Collect document collateral information.  It is done in chunks as we iterate through our document collection.
        Dim collectIterationSize = 1000 'Using an iteration size of 1000.  May be adjusted if necessary.
        ' The limit is the distinct document count, so with 2500 IDs, chunks of 1000, 1000 and 500
        ' bring iterationCount to 2500 and end the loop.
        Dim iterationLimit As Integer = documentIDs.LongCount()
        Dim iterationCount = 0
        ' Holds anonymous join results, so reading Collaterals and DocumentID from these items
        ' later is resolved at run time.
        Dim documentCollaterals As New List(Of Object)
        While iterationCount < iterationLimit

            'Collect a chunk of document IDs
            Dim documentIDsChunk As List(Of Integer) = documentIDs.Take(collectIterationSize).ToList()
            iterationCount += documentIDsChunk.Count
            ' Removing the taken IDs from the front makes the next Take return the following
            ' chunk, and leaves documentIDs empty after the loop.
            documentIDs.RemoveRange(0, documentIDsChunk.Count)

            'Join to collaterals
            Dim joinedCollaterals = From documentId In documentIDsChunk
                        Group Join collateral In collaterals
                        On documentId Equals collateral.DocumentId
                        Into foundCollaterals = Group
                        From foundCollateral In foundCollaterals.DefaultIfEmpty()
                        Where documentIDsChunk.Contains(documentId)
                        Select New With {.Collaterals = foundCollaterals, .DocumentID = documentId}

            'Collect document collateral information in the main list
            documentCollaterals.AddRange(joinedCollaterals.ToList())

        End While

        'Set collateral information in the report items
        Dim collateralsList = documentCollaterals.Select(Function(item) New IndexReportCollateral() With {.Collateral = Me._SetIndexReportCollateral(item.Collaterals), .DocumentID = item.DocumentID}).DistinctBy(Function(item) item.DocumentID).ToList()
        ' The group join yields one row per collateral of a document, each carrying the whole
        ' group, or a single row with an empty group when there is none. DistinctBy keeps one
        ' entry per document, so a document without collateral gets an empty string.
        For Each collateralItem In collateralsList
            ' Several report items can share a document, so every matching item receives the same
            ' text and is changed in place.
            Dim reportItem As List(Of IndexReportItem) = reportItems.Where(Function(item) item.DocumentID = collateralItem.DocumentID).ToList()
            For Each repItem In reportItem
                repItem.Collateral = collateralItem.Collateral
            Next
        Next

    End Sub

    ''' <summary>
    ''' Set index report collateral information.
    ''' </summary>
    ''' <param name="collaterals">The collaterals list.</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.CannotBeUnitTested)>
    Private Function _SetIndexReportCollateral(ByVal collaterals As IEnumerable(Of CollateralEntity)) As String

        Dim collateralText As String = String.Empty
        For Each collateral In collaterals
            ' Appends "Year Make VIN Notes; " for each collateral, in enumeration order.
            collateralText = String.Format("{0}{1} {2} {3} {4}; ", {collateralText, collateral.Year, collateral.Make, collateral.VIN, collateral.Notes})
        Next

        ' Trim drops the final space and TrimEnd the trailing semicolon, so two collaterals give
        ' "2010 Ford V1 n1; 2012 Kia V2 n2" and none gives an empty string.
        Return collateralText.Trim().TrimEnd(";")

    End Function

#End Region

    ''' <summary>
    ''' Translates <paramref name="businessRegistrationOwnerEntities"/> to BusinessRegistrationRenewalReportOwnerItem collection.
    ''' </summary>
    ''' <param name="businessRegistrationOwnerEntities">
    ''' BusinessRegistrationOwnerEntity collection to translate
    ''' </param>
    Private Function _TranslateBusinessRegistrationOwnerEntites(ByVal businessRegistrationOwnerEntities As IEnumerable(Of BusinessRegistrationOwnerEntity)) _
                                                                As List(Of BusinessRegistrationRenewalReportOwnerItem)

        ' Returned as is for empty input, so callers get an empty list rather than Nothing.
        Dim ownerItems As New List(Of BusinessRegistrationRenewalReportOwnerItem)

        ' Reuses the input when it already is a List, otherwise materializes it once so Any and
        ' the query below do not enumerate the source twice.
        Dim ownerEntityCount = If(TryCast(businessRegistrationOwnerEntities, List(Of BusinessRegistrationOwnerEntity)), businessRegistrationOwnerEntities.ToList())
        If ownerEntityCount.Any() Then

            ' Each entity maps to one item in input order, and OwnerState fills both state fields.
            ' A missing phone becomes an empty string. Sort.Value throws for any entity without a
            ' Sort value.
            ownerItems = (From ownerEntity In ownerEntityCount
                         Select New BusinessRegistrationRenewalReportOwnerItem() With
                            {.AbbreviatedState = ownerEntity.OwnerState,
                             .BusinessRegistrationID = ownerEntity.BusinessRegistrationID,
                             .BusinessRegistrationOwnerID = ownerEntity.BusinessRegistrationOwnerID,
                             .FullName = FormatName(ownerEntity.OwnerFirstName, String.Empty, ownerEntity.OwnerLastName, String.Empty),
                             .OwnerAddress = ownerEntity.OwnerAddress,
                             .OwnerCity = ownerEntity.OwnerCity,
                             .OwnerFirstName = ownerEntity.OwnerFirstName,
                             .OwnerLastName = ownerEntity.OwnerLastName,
                             .OwnerPhone = If(ownerEntity.OwnerPhone IsNot Nothing, FormatPhoneNumber(ownerEntity.OwnerPhone), String.Empty),
                             .OwnerState = ownerEntity.OwnerState,
                             .OwnerZip = ownerEntity.OwnerZip,
                             .Sort = ownerEntity.Sort.Value}).ToList()
        End If

        Return ownerItems

    End Function

#End Region

End Class
End Namespace
