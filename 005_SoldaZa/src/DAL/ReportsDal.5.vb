' Answers report questions against the DocuPro data context: whether a death record exists for a
' document number, how a parcel's legal description reads under a configurable template, which
' documents and book/page values feed the fee and reception report, and which business owners and
' collaterals belong to given ids. The fee and reception builders take the caller's context and
' return unexecuted IQueryable objects, so the caller must enumerate them before disposing that
' context. The other database methods open their own context from _connectionString and run their
' queries before it is disposed. The fee and reception dispatcher picks one of four builders from
' two filter flags.
Imports System.Data.Entity
Imports System.Linq.Expressions
Imports System.Text.RegularExpressions
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Reports.Criteria
Imports DocuProCommon.Reports.POCO
Imports SoldaZa.Data

Namespace DAL
    Partial Public Class ReportsDal

#Region " Methods "

#Region " public "

        ''' <summary>
        ''' True only when a document with this number has a primary instrument row and a linked
        ''' birth/death record whose RecordType is exactly "Death"; all joins are inner, so a
        ''' document without a primary instrument yields False.
        ''' </summary>
        Public Function DeathNumberExists(documentNumber As String) As Boolean
            Using dbContext As New DocuProDataContext(_connectionString)
                ' Any runs as a single existence check in the database, so duplicate rows from
                ' multiple matches do not matter and nothing is materialized.
                Return (From deaths In dbContext.BirthAndDeathEntities
                        Join documents In dbContext.DocumentEntities On deaths.DocumentID Equals documents.DocumentId
                        Join docInstruments In dbContext.DocumentInstrumentEntities On documents.DocumentId Equals docInstruments.DocumentId
                        Where documents.DocumentNumber = documentNumber AndAlso docInstruments.IsPrimary AndAlso deaths.RecordType = "Death").Any
            End Using
        End Function

#End Region

#Region "private"

        ''' <summary>
        ''' Fills the template in args.LegalFormat by replacing the tokens [lot], [block], [sub],
        ''' [city], [twp], [rge], [sec], [legal], [custom1], [custom2], [custom3] and [notes] with
        ''' label plus value plus one trailing space, or with nothing when the value is blank. For
        ''' example, format "[lot] [block]", lot "5", LotLabel "L:" and blank block give
        ''' "[lot][block]", then "L:5 [block]", then "L:5 " trimmed to "L:5".
        ''' </summary>
        Private Function _FormatLegalDescription(args As PT55ReportArgs, legal As LegalEntity) As String
            ' Every space in the format is dropped, so blank tokens leave no gaps; the only
            ' separators are the trailing spaces appended to non-empty values, and any literal
            ' text in the format loses its spaces too.
            Dim legalDescription As String = args.LegalFormat.Replace(" ", String.Empty)
            Dim lot As String = If(Not String.IsNullOrWhiteSpace(legal.Lot), $"{args.LotLabel}{legal.Lot}", String.Empty)
            Dim block As String = If(Not String.IsNullOrWhiteSpace(legal.Block), $"{args.BlockLabel}{legal.Block}", String.Empty)
            Dim subdivision As String = If(legal.SubdivisionEntity IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(legal.SubdivisionEntity.Name), $"{args.SubdivisionLabel}{legal.SubdivisionEntity.Name}", String.Empty)
            Dim city As String = If(legal.CityEntity IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(legal.CityEntity.CityName), $"{args.CityLabel}{legal.CityEntity.CityName}", String.Empty)
            Dim township As String = If(Not String.IsNullOrWhiteSpace(legal.Township), $"{args.TownshipLabel}{legal.Township}", String.Empty)
            Dim section As String = If(Not String.IsNullOrWhiteSpace(legal.Section), $"{args.SectionLabel}{legal.Section}", String.Empty)
            Dim range As String = If(Not String.IsNullOrWhiteSpace(legal.Range), $"{args.RangeLabel}{legal.Range}", String.Empty)
            ' Stays empty unless legal.Legal has text, so the [legal] token disappears for parcels
            ' without free-text legal.
            Dim legalDesc As String = String.Empty
            Dim custom1 As String = If(Not String.IsNullOrWhiteSpace(legal.Custom1), $"{args.Custom1Label}{legal.Custom1}", String.Empty)
            Dim custom2 As String = If(Not String.IsNullOrWhiteSpace(legal.Custom2), $"{args.Custom2Label}{legal.Custom2}", String.Empty)
            Dim custom3 As String = If(Not String.IsNullOrWhiteSpace(legal.Custom3), $"{args.Custom3Label}{legal.Custom3}", String.Empty)
            Dim notes As String = If(Not String.IsNullOrWhiteSpace(legal.Notes), $"{args.NotesLabel}{legal.Notes}", String.Empty)

            'populate text of the legal description format
            legalDescription = Trim(legalDescription.Replace("[lot]", lot & If(String.IsNullOrEmpty(lot), String.Empty, " ")))
            legalDescription = Trim(legalDescription.Replace("[block]", block & If(String.IsNullOrEmpty(block), String.Empty, " ")))
            legalDescription = Trim(legalDescription.Replace("[sub]", subdivision & If(String.IsNullOrEmpty(subdivision), String.Empty, " ")))
            legalDescription = Trim(legalDescription.Replace("[city]", city & If(String.IsNullOrEmpty(city), String.Empty, " ")))
            legalDescription = Trim(legalDescription.Replace("[twp]", township & If(String.IsNullOrEmpty(township), String.Empty, " ")))
            legalDescription = Trim(legalDescription.Replace("[rge]", range & If(String.IsNullOrEmpty(range), String.Empty, " ")))
            legalDescription = Trim(legalDescription.Replace("[sec]", section & If(String.IsNullOrEmpty(section), String.Empty, " ")))
            ' Free-text legal is split on commas and rejoined with ", ", which normalizes spacing
            ' after each comma. For example, "A,B, C" becomes ", A, B,  C", then "A, B,  C" after
            ' the leading comma and space are stripped.
            If legal.Legal IsNot Nothing AndAlso legal.Legal <> String.Empty Then
                Dim tmp As String = legal.Legal
                Dim ary() As String = tmp.Split(Chr(44))
                tmp = String.Empty
                For Each segment In ary
                    tmp = $"{tmp}, {segment}"
                Next
                legalDesc = $"{args.LegalLabel}{tmp.TrimStart(Chr(44)).TrimStart(Chr(32))}"
                ' Collapses runs of two or more spaces across label and text, so the double space
                ' left by a segment that already began with a space ("B,  C") becomes single.
                legalDesc = Regex.Replace(legalDesc, " {2,}", " ")
            End If
            ' [legal] is filled after the lot-to-section tokens and before the custom and notes
            ' tokens; each step's Trim only strips the ends, so spaces between filled values
            ' remain.
            legalDescription = Trim(legalDescription.Replace("[legal]", legalDesc & If(String.IsNullOrEmpty(legalDesc), String.Empty, " ")))
            legalDescription = Trim(legalDescription.Replace("[custom1]", custom1 & If(String.IsNullOrEmpty(custom1), String.Empty, " ")))
            legalDescription = Trim(legalDescription.Replace("[custom2]", custom2 & If(String.IsNullOrEmpty(custom2), String.Empty, " ")))
            legalDescription = Trim(legalDescription.Replace("[custom3]", custom3 & If(String.IsNullOrEmpty(custom3), String.Empty, " ")))
            legalDescription = Trim(legalDescription.Replace("[notes]", notes & If(String.IsNullOrEmpty(notes), String.Empty, " ")))
            Return legalDescription
        End Function

        ''' <summary>
        ''' Chooses the query by the two flags, covering all four combinations. The class filter
        ''' adds one row per document class, and the instrument group filter adds one row per group
        ''' of the primary instrument. The query is returned unexecuted and is bound to the caller's
        ''' dbContext.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
        Private Function _BuildFeeAndReceptionReportQuery(filterByDocumentClass As Boolean, filterByInstrumentGroup As Boolean, dbContext As DocuProDataContext) As IQueryable(Of FeeAndReceptionReportIntermediateItem)

            'filterByDocumentClass & Not filterByInstrumentGroup
            If filterByDocumentClass = True AndAlso filterByInstrumentGroup = False Then
                Return _BuildFeeAndReceptionReportFilterByDocumentClassQuery(dbContext)
                'filterByInstrumentGroup & Not filterByDocumentClass
            ElseIf filterByInstrumentGroup = True AndAlso filterByDocumentClass = False Then
                Return _BuildFeeAndReceptionReportFilterByInstrumentGroupQuery(dbContext)
                'filterByInstrumentGroup & filterByDocumentClass
            ElseIf filterByInstrumentGroup = True AndAlso filterByDocumentClass = True Then
                Return _BuildFeeAndReceptionReportFilterByInstrumentGroupAndDocumentClassQuery(dbContext)
            Else
                ' Reached only when both flags are False, so no ClassId or InstrumentGroupId is
                ' projected.
                Return _BuildFeeAndReceptionReportBasicQuery(dbContext)
            End If

        End Function

        ''' <summary>
        ''' Every document, one row each, for the fee and reception report's id search.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
        Private Function _BuildFeeAndReceptionReportBasicQuery(dbContext As DocuProDataContext) As IQueryable(Of FeeAndReceptionReportIntermediateItem)
            ' ClassId, InstrumentGroupId, BookOrder and PageOrder are left unassigned here.
            Return From documents In dbContext.DocumentEntities
                   Select New FeeAndReceptionReportIntermediateItem With {
                       .DocumentId = documents.DocumentId,
                       .DocumentNumber = documents.DocumentNumber,
                       .RecordDateTime = documents.DateRecorded}
        End Function

        ''' <summary>
        ''' One row per document and class, with the class id the criteria filter on.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
        Private Function _BuildFeeAndReceptionReportFilterByDocumentClassQuery(dbContext As DocuProDataContext) As IQueryable(Of FeeAndReceptionReportIntermediateItem)
            ' The correlated From acts as an inner join, so documents with no class rows are left
            ' out entirely.
            Return From documents In dbContext.DocumentEntities
                   From docClasses In dbContext.DocumentClassEntities.Where(Function(dc) dc.DocumentId = documents.DocumentId)
                   Select New FeeAndReceptionReportIntermediateItem With {
                       .DocumentId = documents.DocumentId,
                       .DocumentNumber = documents.DocumentNumber,
                       .RecordDateTime = documents.DateRecorded,
                       .ClassId = docClasses.ClassId}
        End Function

        ''' <summary>
        ''' One row per document and instrument group of its primary instrument, with the group id the
        ''' criteria filter on.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
        Private Function _BuildFeeAndReceptionReportFilterByInstrumentGroupQuery(dbContext As DocuProDataContext) As IQueryable(Of FeeAndReceptionReportIntermediateItem)
            ' Documents without a primary instrument, or whose primary instrument belongs to no
            ' group, drop out; an instrument in two groups gives the document two rows.
            Return From documents In dbContext.DocumentEntities
                   From docInstruments In dbContext.DocumentInstrumentEntities.Where(Function(di) di.DocumentId = documents.DocumentId AndAlso di.IsPrimary)
                   From instrumentGroups In dbContext.InstrumentGroupInstrumentEntities.Where(Function(igi) igi.InstrumentId = docInstruments.InstrumentId)
                   Select New FeeAndReceptionReportIntermediateItem With {
                       .DocumentId = documents.DocumentId,
                       .DocumentNumber = documents.DocumentNumber,
                       .RecordDateTime = documents.DateRecorded,
                       .InstrumentGroupId = instrumentGroups.InstrumentGroupId}
        End Function

        ''' <summary>
        ''' One row per document, class and instrument group of its primary instrument.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
        Private Function _BuildFeeAndReceptionReportFilterByInstrumentGroupAndDocumentClassQuery(dbContext As DocuProDataContext) As IQueryable(Of FeeAndReceptionReportIntermediateItem)
            ' Rows per document are its class count times its primary instrument's group count, so
            ' two classes and three groups give six rows sharing one DocumentId.
            Return From documents In dbContext.DocumentEntities
                   From docClasses In dbContext.DocumentClassEntities.Where(Function(dc) dc.DocumentId = documents.DocumentId)
                   From docInstruments In dbContext.DocumentInstrumentEntities.Where(Function(di) di.DocumentId = documents.DocumentId AndAlso di.IsPrimary)
                   From instrumentGroups In dbContext.InstrumentGroupInstrumentEntities.Where(Function(igi) igi.InstrumentId = docInstruments.InstrumentId)
                   Select New FeeAndReceptionReportIntermediateItem With {
                       .DocumentId = documents.DocumentId,
                       .DocumentNumber = documents.DocumentNumber,
                       .RecordDateTime = documents.DateRecorded,
                       .ClassId = docClasses.ClassId,
                       .InstrumentGroupId = instrumentGroups.InstrumentGroupId}
        End Function

        ''' <summary>
        ''' The report rows of the given documents with the book and page of their primary instrument,
        ''' zero-padded to ten characters so that numbers sort in numeric order. A document without a
        ''' primary instrument keeps one row with no book or page.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
        Private Function _BuildMainFeeAndReceptionReportQuery(dbContext As DocuProDataContext, documentIds As List(Of Integer)) As IQueryable(Of FeeAndReceptionReportIntermediateItem)
            ' documentIds.Contains is translated into an IN list in the SQL. DefaultIfEmpty makes
            ' the instrument a left join. Padding keeps the last ten characters, so book "12"
            ' becomes "0000000012", and a value longer than ten characters loses its leading
            ' characters.
            Return From documents In dbContext.DocumentEntities
                   Where documentIds.Contains(documents.DocumentId)
                   From docInstruments In dbContext.DocumentInstrumentEntities.Where(Function(di) di.DocumentId = documents.DocumentId AndAlso di.IsPrimary).DefaultIfEmpty()
                   Select New FeeAndReceptionReportIntermediateItem With {
                       .DocumentId = documents.DocumentId,
                       .DocumentNumber = documents.DocumentNumber,
                       .RecordDateTime = documents.DateRecorded,
                       .BookOrder = DbFunctions.Right("0000000000" & docInstruments.Book, 10),
                       .PageOrder = DbFunctions.Right("0000000000" & docInstruments.Page, 10)}
        End Function

        ''' <summary>
        ''' Returns the owners of one registration whose Sort is greater than 1, which excludes
        ''' those at position 1 or lower; ToList runs the query before the context is disposed, so
        ''' the returned list is usable afterwards.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
        Private Function _GetBusinessRegistrationOtherOwnerEntities(ByVal businessRegistrationID As Integer) As IEnumerable(Of BusinessRegistrationOwnerEntity)

            ' This empty list is only returned as is if the query is never reached; otherwise
            ' ToList replaces it.
            Dim entities As New List(Of BusinessRegistrationOwnerEntity)

            Using dbContext As New DocuProDataContext(_connectionString)

                Dim query = From ownerEntity In dbContext.BusinessRegistrationOwnerEntities
                            Where ownerEntity.BusinessRegistrationID = businessRegistrationID AndAlso
                                ownerEntity.Sort > 1

                entities = query.ToList

            End Using

            Return entities

        End Function

        ''' <summary>
        ''' Loads collaterals for the given document ids in batches of at most 1000 ids, each batch
        ''' in its own context, so no single query carries more than 1000 ids. For example, 2500 ids
        ''' run as 1000, 1000 and 500. An empty list skips the loop and returns an empty result. The
        ''' caller's list is consumed during the loop and refilled in Finally from the copy kept in
        ''' ids.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
        Private Function _GetCollateralsByDocumentID(documentIds As List(Of Integer)) As List(Of CollateralEntity)

            Dim ids As New List(Of Integer)
            Dim result As New List(Of CollateralEntity)
            ' Captured before the list shrinks; the loop compares the running index against this
            ' fixed count rather than the live Count.
            Dim idCount As Integer = documentIds.Count
            Dim index As Integer = 0
            ids.AddRange(documentIds)

            Try
            Do While index < idCount
                ' Always takes from the front, because RemoveRange below drops each batch so the
                ' next Take sees the following ids.
                Dim idsToSearch = documentIds.Take(1000).ToList
                index += idsToSearch.Count
                documentIds.RemoveRange(0, idsToSearch.Count)

                ' Each batch opens and disposes its own context, so a failure in a later batch
                ' still leaves earlier results in result until the exception propagates.
                Using dbContext As New DocuProDataContext(_connectionString)

                    'IMPORTANT: Must enumerate collateralEntities & insert data prior to querying Collateral table again
                    Dim collateralEntities = (From collateralEntity In dbContext.CollateralEntities
                                              Where idsToSearch.Contains(CInt(collateralEntity.DocumentId))
                                              Select collateralEntity).ToList

                    ' Results are appended in batch order; order within a batch is whatever the
                    ' database returns.
                    result.AddRange(collateralEntities)

                End Using
            Loop
            Finally
            ' Restores the caller's list whether or not every batch succeeds.
            documentIds.Clear()
            documentIds.AddRange(ids)
            End Try
            ' Returned only when every batch succeeds; on an exception the caller's list is still
            ' restored, but no partial result is returned.
            Return result

        End Function

#End Region

#End Region

    End Class

End Namespace
