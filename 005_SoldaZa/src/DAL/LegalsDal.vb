' Reads and writes legal descriptions and their lookup data (cities, subdivisions,
' township/range/section records and government lot counts) through an Entity Framework context.
' Every public method opens its own DocuProDataContext from the connection string fixed at
' construction and disposes it before returning, so entities handed back are no longer tracked and
' later changes must come back through an update method. Adds copy the store-generated key back
' onto the caller's edit item, and updates either reload and change a tracked row or attach a
' detached one as fully modified. The uniqueness and usage checks are separate calls from the
' adds, updates and deletes, which do not run them. A few maintenance methods send raw T-SQL
' directly.
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.Data
Imports DocuProCommon.POCO
Imports System.Data.Entity
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports MoreLinq
Namespace DAL
Public Class LegalsDal
    ''' <summary>
    ''' Shared by every method; each call builds a fresh context from it, so no state survives
    ''' between calls apart from this string.
    ''' </summary>
    Private ReadOnly _connectionString As String
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ConfigFile)>
    Sub New()
        ' Taken from application settings, so this constructor depends on the configuration file
        ' being present.
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ConfigFile)>
    Sub New(ByVal connectionString As String)
        _connectionString = connectionString
    End Sub


    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
    Public Sub AddCity(ByVal cityEditITem As CityEditItem)
        Using dpc As New DocuProDataContext(_connectionString)
            Dim ce = New CityEntity()
            ce.CityName = cityEditITem.Name
            dpc.CityEntities.Add(ce)
            dpc.SaveChanges()

            ' CityId is only known after SaveChanges, when Entity Framework reads back the
            ' generated key; writing it onto the caller's item lets that item be used for later
            ' updates or deletes.
            cityEditITem.CityId = ce.CityId

        End Using
    End Sub
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
    Public Sub AddLegalEntity(ByVal legalEntity As LegalEntity)
        Using dpc As New DocuProDataContext(_connectionString)
            ' The caller's own object is added, so after the save it carries its generated key,
            ' and it leaves the context detached when the context is disposed.
            dpc.LegalEntities.Add(legalEntity)
            dpc.SaveChanges()
        End Using
    End Sub
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
    Public Sub AddLegalEntities(ByVal legals As List(Of LegalEntity))
        Using dpc As New SoldaZa.Data.DocuProDataContext(_connectionString)
            ' All rows are queued and written by a single SaveChanges, so one failing row makes
            ' that call fail rather than leaving the rest saved.
            dpc.LegalEntities.AddRange(legals)
            dpc.SaveChanges()
        End Using

    End Sub
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
    Public Sub AddSubdivision(ByVal subdivisionEditItem As SubdivisionEditItem)
        Using dpc As New DocuProDataContext(_connectionString)
            Dim se = New SubdivisionEntity()
            se.Notes = subdivisionEditItem.Notes
            se.Code = subdivisionEditItem.Code
            se.Condo = subdivisionEditItem.Condo
            se.JurisdictionId = subdivisionEditItem.JurisdictionId
            se.Name = subdivisionEditItem.Name
            ' The edit item's Range, Section and Township map to the entity's Rge, Sec and Twp
            ' columns; UpdateSubdivision uses the same mapping.
            se.Rge = subdivisionEditItem.Range
            se.Sec = subdivisionEditItem.Section
            se.Twp = subdivisionEditItem.Township
            se.CityId = subdivisionEditItem.CityId
            dpc.SubdivisionEntities.Add(se)
            dpc.SaveChanges()
            subdivisionEditItem.SubdivisionID = se.SubdivisionId
        End Using
    End Sub
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFramework)>
    Public Sub AddTRSEntity(ByVal townshipRangeSectionEntity As TownshipRangeSectionEntity)
        Using dpc As New DocuProDataContext(_connectionString)
            dpc.TownshipRangeSectionEntities.Add(townshipRangeSectionEntity)
            dpc.SaveChanges()
        End Using
    End Sub

    Public Function GetCityEntities(ByVal includeSubdivisions As Boolean) As List(Of CityEntity)
        Using dpc As New DocuProDataContext(_connectionString)
            Dim result = From cityEntity In dpc.CityEntities
                    Order By cityEntity.CityName
                    Select cityEntity

            ' Reassigning keeps the query composable; the string must match the navigation
            ' property name. Because the context is disposed before the list is used, subdivisions
            ' not included here are not loaded through it later.
            If includeSubdivisions Then result = result.Include("Subdivisions")
            Return result.ToList()
        End Using
    End Function

    Public Function GetCityGridItems() As List(Of CityEditItem)
        Using dpc As New DocuProDataContext(_connectionString)
            Dim result = From ce In dpc.CityEntities
                    Select New CityEditItem With {
                    .CityId = ce.CityId,
                    .Name = ce.CityName,
                    .OriginalName = ce.CityName
                    }

            ' MoreLinq's DistinctBy works on the enumerable, so all city rows are fetched and
            ' de-duplicated in memory, keeping the first item per CityId. OriginalName holds the
            ' name as loaded.
            Return result.DistinctBy(Function(item) item.CityId).ToList

        End Using
    End Function


    Public Function GetLegalsByDocumentIdRange(ByVal startingId As Long, ByVal endingId As Long) As List(Of LegalEntity)
        ' Replaced by the query result; it only gives the variable a non-null starting value.
        Dim result As New List(Of LegalEntity)
        Using dpc As New DocuProDataContext(_connectionString)
            Dim legals = From l In dpc.LegalEntities
                    Where l.DocumentId >= startingId
                    Order By l.DocumentId, l.SortOrder

            ' An endingId of zero or less means no upper bound: (100, 0) returns every legal with
            ' DocumentId 100 or more, while (100, 150) returns 100 through 150 inclusive, both
            ' ordered by document and sort order.
            If endingId > 0 Then
                legals = From l In legals
                        Where l.DocumentId <= endingId
            End If

            result = legals.ToList()

        End Using

        Return result

    End Function

    ''' <summary>
    ''' Gets the legals of the documents in the criteria's id filter, from its minimum sort order on when one is given,
    ''' ordered by document and sort order.
    ''' </summary>
    Public Function GetLegalsByDocumentId(ByVal criteria As LegalsCriteria) As List(Of LegalEntity)
        Using dpc As New DocuProDataContext(_connectionString)
            Dim documentIds = criteria.DocumentIdFilter
            ' Contains on an in-memory collection becomes a SQL IN list; legals with no DocumentId
            ' are dropped, and an empty filter yields an empty result.
            Dim legals = From l In dpc.LegalEntities
                    Where l.DocumentId.HasValue AndAlso documentIds.Contains(l.DocumentId.Value)

            If criteria.MinSortOrder.HasValue Then
                ' Copied into a local so the query captures a plain value that Entity Framework
                ' can send as a parameter.
                Dim minSortOrder = criteria.MinSortOrder.Value
                legals = From l In legals
                        Where l.SortOrder >= minSortOrder
            End If

            ' Ordering is applied after both filters so the optional sort-order filter does not
            ' disturb it.
            Return legals.OrderBy(Function(l) l.DocumentId).ThenBy(Function(l) l.SortOrder).ToList()
        End Using
    End Function

    Public Function GetSubdivisionCount() As Integer
        Using dpc As New DocuProDataContext(_connectionString)
            Dim result = From se In dpc.SubdivisionEntities
                    Select se.SubdivisionId

            ' Count runs as a COUNT query on the server, so subdivision rows are not loaded.
            Return result.Count()
        End Using
    End Function

    Public Function GetSurveyNamesForDropDown() As List(Of String)
        Using dpc As New DocuProDataContext(_connectionString)
            Dim result = From l In dpc.LegalEntities
                    Where l.SurveyName IsNot Nothing AndAlso l.SurveyName <> ""
                    Order By l.SurveyName
                    Select l.SurveyName
            ' Distinct does not keep the earlier Order By, so the names are sorted again after
            ' duplicates are removed.
            Return result.Distinct.OrderBy(Function(name) name).ToList()
        End Using
    End Function

    Public Function GetTRSGridItems(ByVal criteria As TRSCriteria) As List(Of TRSGridItem)
        Using dpc As New DocuProDataContext(_connectionString)
            Dim result = From trs In dpc.TownshipRangeSectionEntities
                        Select trs

            ' Blank or whitespace filters are skipped; when both township and range are given they
            ' combine as AND with exact string equality.
            If Not String.IsNullOrWhiteSpace(criteria.TownshipFilter) Then
                    result = From item In result
                        Where item.Township = criteria.TownshipFilter
                    End If

            If Not String.IsNullOrWhiteSpace(criteria.RangeFilter) Then
                result = From item In result
                    Where item.Range = criteria.RangeFilter
                End If

            Dim summary = From item In result
                Select New TRSGridItem With {
                    .Township = item.Township,
                    .Range = item.Range,
                    .RangeDirection = item.RangeDirection,
                    .RangeFraction = item.RangeFraction,
                    .Section = item.Section,
                    .SectionTemplateId = CType(item.SectionTemplateID, String),
                    .TRSId = item.TownshipRangeSectionID,
                    .TownshipDirection = item.TownshipDirection,
                    .TownshipFraction = item.TownshipFraction,
                    .GovernmentLotCount = (From gle As GovernmentLotEntity In dpc.GovernmentLotEntities
                                        Where gle.TownshipRangeSectionID = item.TownshipRangeSectionID
                                        Select gle).Count
                    }


            Return summary.ToList()

        End Using
    End Function



    Public Function GetDocumentIdsUsingCity(ByVal cityId As Integer) As List(Of Integer)
        Using dpc As New DocuProDataContext(_connectionString)
            ' The join keeps only document ids that also have a document row; Distinct then
            ' sorting turns legals for city 5 on documents 7, 3 and 7 into the list 3, 7.
            Dim result = (From le In dpc.LegalEntities
                        Join de In dpc.DocumentEntities
                                 On le.DocumentId Equals de.DocumentId
                        Where le.CityId.HasValue AndAlso le.CityId = cityId
                        Select de.DocumentId).Distinct.OrderBy(Function(item) item)

            Return result.ToList()


        End Using

    End Function

    Public Function GetDocumentIdsUsingSubdivision(ByVal subdivisionID As Integer) As List(Of Integer)
        Using dpc As New DocuProDataContext(_connectionString)
            ' Same pattern as the city lookup: one entry per document, ascending, for every legal
            ' that points at the subdivision.
            Dim result = (From le In dpc.LegalEntities
                        Join de In dpc.DocumentEntities
                                 On le.DocumentId Equals de.DocumentId
                        Where le.SubdivisionId.HasValue AndAlso le.SubdivisionId = subdivisionID
                        Select de.DocumentId).Distinct.OrderBy(Function(item) item)

            Return result.ToList()


        End Using

    End Function
    Public Function GetValidUniqueTRSRecords() As List(Of LegalToTRSConversion)
        Dim result As New List(Of LegalToTRSConversion)

        Using dpc As New DocuProDataContext(_connectionString)
            ' A row qualifies only when township, section and range are all non-null, not blank
            ' after trimming, and not the literal "0". The stored values are projected untrimmed,
            ' so "12 " and "12" remain different triples.
            Dim trs = From legalEntity In dpc.LegalEntities
                      Where legalEntity.Township IsNot Nothing AndAlso legalEntity.Township.Trim <> String.Empty AndAlso
                      legalEntity.Section IsNot Nothing AndAlso legalEntity.Section.Trim <> String.Empty AndAlso
                      legalEntity.Range IsNot Nothing AndAlso legalEntity.Range.Trim <> String.Empty AndAlso
                      legalEntity.Township <> "0" AndAlso legalEntity.Section <> "0" AndAlso legalEntity.Range <> "0"
                      Select New LegalToTRSConversion With {
                        .LegalRange = legalEntity.Range,
                        .LegalSection = legalEntity.Section,
                        .LegalTownship = legalEntity.Township
                        }
            ' Distinct over the projection is done by the database on the three columns, so
            ' uniqueness is by the range, section and township values.
            result = trs.Distinct.ToList

        End Using

        Return result
    End Function
    Public Function IsCityNameUsed(ByVal currentCityId As Integer, ByVal name As String) As Boolean
        Using dpc As New DocuProDataContext(_connectionString)
            ' The row being edited is excluded, so saving a city under its own unchanged name is
            ' not reported as a conflict.
            Dim result = From cityEntity In dpc.CityEntities
                        Where cityEntity.CityName = name AndAlso cityEntity.CityId <> currentCityId
                        Select cityEntity.CityId
            Return result.Any()
        End Using
    End Function
    Public Function IsSubdivisionNameUsed(ByVal currentSubdivisionID As Integer, ByVal name As String, ByVal cityId? As Integer) As Boolean
        Using dpc As New DocuProDataContext(_connectionString)
            Dim result = From se In dpc.SubdivisionEntities
                Where se.Name = name AndAlso se.SubdivisionId <> currentSubdivisionID

            ' Without a city the name is checked against every subdivision; with one, only
            ' subdivisions in that city count, and those with no city are ignored. A name used
            ' only in city 3 is therefore free for city 4.
            If cityId.HasValue Then
                result = From subdivision In result
                Where subdivision.CityId.HasValue AndAlso subdivision.CityId.Value = cityId.Value
            End If
            Return result.Any

        End Using
    End Function
    ''' <summary>
    ''' Checks for a code change and does the appropriate checking depending on whether a city is involved
    ''' </summary>
    ''' <param name="currentSubdivisionID">The existing (old) subdivision ID</param>
    ''' <param name="code">The new code</param>
    ''' <param name="cityId">The id of the city - can be null</param>
    ''' <returns>Whether the code is in use for the given city id or not depending upon whether cityId is null</returns>
    Public Function IsSubdivisionCodeUsed(ByVal currentSubdivisionID As Integer, ByVal code As String, ByVal cityId? As Integer) As Boolean
        Using dpc As New DocuProDataContext(_connectionString)
            Dim result = From se In dpc.SubdivisionEntities
                Where se.Code = code AndAlso se.SubdivisionId <> currentSubdivisionID

            ' Uses the same city scoping as the name check.
            If cityId.HasValue Then
                result = From subdivision In result
                Where subdivision.CityId.HasValue AndAlso subdivision.CityId.Value = cityId.Value
            End If
            Return result.Any
        End Using
    End Function
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseMaintenance)>
    Public Sub ReseedTRSTable(ByVal initialSeedValue As Integer)
        Using dpc As New DocuProDataContext(_connectionString)
            ' TRUNCATE removes every row and resets the identity to its defined seed, so it must
            ' run before the reseed or it would undo it.
            dpc.Database.ExecuteSqlCommand("TRUNCATE TABLE [TRS];")
            ' initialSeedValue is an Integer placed into the command text; after a truncate, SQL
            ' Server gives the next inserted row this value itself rather than value plus
            ' increment.
            dpc.Database.ExecuteSqlCommand($"DBCC CHECKIDENT ('[TRS]', RESEED, {initialSeedValue});")
        End Using
    End Sub
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ConfigFile)>
    Public Sub TruncateSubdivisionsTable()
        Using dpc As New DocuProDataContext(_connectionString)
            ' SQL Server refuses TRUNCATE on a table referenced by a foreign key, in which case
            ' this call throws.
            dpc.Database.ExecuteSqlCommand("TRUNCATE TABLE [Subdivisions];")
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IncorrectlyCounted)>
    Public Sub UpdateLegal(ByRef currentLegal As LegalEntity)
        Using dpc As New DocuProDataContext(_connectionString)
            ' Attaching and marking the entity Modified writes every mapped column from the passed
            ' object without reading the row first, so properties the caller left unset overwrite
            ' stored values.
            dpc.LegalEntities.Attach(currentLegal)
            dpc.Entry(currentLegal).State = EntityState.Modified
            dpc.SaveChanges()
        End Using
    End Sub
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ConfigFile)>
    Public Function CorrectLegalSorts(ByVal startingId As Long, ByVal endingId As Long) As Long
        Using dpc As New DocuProDataContext(_connectionString)
            ' ROW_NUMBER partitioned by DocID renumbers each document's legals 1..n in their
            ' current Sort order, and updating the CTE writes those numbers back to Legals. For
            ' example, Sort values 2, 5 and 9 on one document become 1, 2 and 3; ties get an
            ' unspecified relative order.
            Dim query As String = "WITH myLegalSorts AS (SELECT LegalID, DocID, Sort, ROW_NUMBER() OVER (PARTITION BY DocID ORDER BY DocID, Sort) AS SortOrderCandidate FROM Legals WHERE DocID >= {0}"
            ' Mirrors GetLegalsByDocumentIdRange: an endingId of zero or less adds no upper bound.
            query &= If(endingId > 0,
            " AND DocID <= {1}",
            "")
            query &= ") UPDATE myLegalSorts SET Sort = SortOrderCandidate"
            ' {0} and {1} become SQL parameters; endingId is always passed even when the text does
            ' not use it. The return value is the number of rows updated.
            Return dpc.Database.ExecuteSqlCommand(query, startingId, endingId)

        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ConfigFile)>
    Public Sub DeleteCity(ByVal cityId As Integer)
        Using dpc As New DocuProDataContext(_connectionString)
            ' Deletes directly in SQL without loading the row, so nothing happens when the id does
            ' not exist; IsCityUsedOnDocuments is not consulted here.
            dpc.Database.ExecuteSqlCommand("DELETE FROM Cities WHERE CityId = {0}", cityId)
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ConfigFile)>
    Public Sub DeleteSubdivision(ByVal subdivisionID As Integer)
        Using dpc As New DocuProDataContext(_connectionString)
            ' Same direct delete as DeleteCity; IsSubdivisionUsedOnDocuments is a separate call.
            dpc.Database.ExecuteSqlCommand("DELETE FROM Subdivisions WHERE SubdivisionID = {0}", subdivisionID)
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataDeletion)>
    Public Sub DeleteTRS(ByVal trsId As Integer)
        Using dpc As New DocuProDataContext(_connectionString)
            Dim trse = (From item In dpc.TownshipRangeSectionEntities
                    Where item.TownshipRangeSectionID = trsId
                    Select item).SingleOrDefault

            If trse IsNot Nothing Then
                dpc.TownshipRangeSectionEntities.Remove(trse)
                dpc.SaveChanges()
            End If
        End Using
    End Sub
    Public Function GetCityId(ByVal cityName As String) As Integer?
        Using dpc As New DocuProDataContext(_connectionString)
            Dim cityId As Integer? = (From cities In dpc.CityEntities
                           Where cities.CityName = cityName
                           Select id = cities.CityId).FirstOrDefault

            ' FirstOrDefault on an integer projection yields 0 when no city has the name, so 0
            ' becomes Nothing; a city stored with id 0 would also come back as Nothing. With
            ' duplicate names, the first row returned is taken, in no specified order.
            If cityId = 0 Then cityId = Nothing
            Return cityId
        End Using
    End Function

    Public Function GetSubdivisionId(ByVal subdivisionName As String) As Integer?
        Using dpc As New DocuProDataContext(_connectionString)
            Dim subdivisionID As Integer? = (From subdivisions In dpc.SubdivisionEntities
                                   Where subdivisions.Name = subdivisionName
                                   Select id = subdivisions.SubdivisionId).FirstOrDefault
            ' Same zero-to-Nothing mapping as GetCityId, for subdivisions matched by name.
            If subdivisionID = 0 Then subdivisionID = Nothing
            Return subdivisionID
        End Using

    End Function

    Public Function GetTownshipsForDropdown(ByVal rangeFilter As String) As List(Of StandardComboBoxItem)

        Using dpc As New DocuProDataContext(_connectionString)
            Dim result = From te In dpc.TownshipRangeSectionEntities
                Select New With {.DisplayText = te.Township, .Value = CType(te.Township, Int32), .Range = te.Range}

            If Not String.IsNullOrWhiteSpace(rangeFilter) Then
                result = From item In result
                         Where item.Range = rangeFilter
            End If

            Dim summary = From item In result
                          Select New StandardComboBoxItem() With {
                    .DisplayText = item.DisplayText,
                    .Value = CType(item.Value, Integer?)
                   }
            ' DistinctBy runs in memory on the numeric value, so "05" and "5" collapse to one
            ' entry showing whichever text came first; no sort order is applied.
            Return summary.DistinctBy(Function(item) item.Value).ToList()

        End Using

    End Function
    Public Function GetRangesForDropdown(ByVal townshipFilter As String) As List(Of StandardComboBoxItem)

        Using dpc As New DocuProDataContext(_connectionString)
            Dim result = From te In dpc.TownshipRangeSectionEntities
                Select New With {.DisplayText = te.Range, .Value = CType(te.Range, Int32), .Township = te.Township}

            If Not String.IsNullOrWhiteSpace(townshipFilter) Then
                result = From item In result
                         Where item.Township = townshipFilter
            End If

            Dim summary = From item In result
                          Select New StandardComboBoxItem() With {
                    .DisplayText = item.DisplayText,
                    .Value = CType(item.Value, Integer?)
                   }
            Return summary.DistinctBy(Function(item) item.Value).ToList()

        End Using

    End Function

    Public Function IsSubdivisionUsedOnDocuments(ByVal subdivisionID As Integer) As Boolean

        Using dpc As New DocuProDataContext(_connectionString)
            Dim documents = From le In dpc.LegalEntities
                            Where le.SubdivisionId.HasValue AndAlso le.SubdivisionId.Value = subdivisionID
                            Select le.DocumentId
            ' Any becomes an EXISTS query, true as soon as one legal references the subdivision.
            Return documents.Any
        End Using

    End Function
    Public Function IsCityUsedOnDocuments(ByVal cityId As Integer) As Boolean

        Using dpc As New DocuProDataContext(_connectionString)
            Dim documents = From le In dpc.LegalEntities
                            Where le.CityId.HasValue AndAlso le.CityId.Value = cityId
                            Select le.DocumentId
            ' True when at least one legal references the city.
            Return documents.Any
        End Using
    End Function

    Public Function IsTRSRecordUsedOnAnyLegals(formattedTownship As String, formattedRange As String, formattedSection As String) As Boolean

        Using dpc As New DocuProDataContext(_connectionString)
            ' Matching is exact string equality on all three columns, so the values must be in the
            ' same form as stored on the legals.
            Dim legals = From le In dpc.LegalEntities
                         Where le.Township = formattedTownship AndAlso
                        le.Range = formattedRange AndAlso
                    le.Section = formattedSection
            Return legals.Any
        End Using

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IncorrectlyCounted)>
    Public Sub UpdateCity(ByVal cityEditITem As CityEditItem)
        Using dpc As New DocuProDataContext(_connectionString)
            ' The row is loaded and tracked, so SaveChanges writes only the changed name; an
            ' unknown id is silently ignored.
            Dim ce = (From cityEntity In dpc.CityEntities
                       Where cityEntity.CityId = cityEditITem.CityId Select cityEntity).SingleOrDefault

            If ce IsNot Nothing Then
                ce.CityName = cityEditITem.Name
                dpc.SaveChanges()
            End If
        End Using

    End Sub
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IncorrectlyCounted)>
    Public Sub UpdateSubdivision(ByVal subdivisionEditItem As SubdivisionEditItem)
        Using dpc As New DocuProDataContext(_connectionString)
            Dim se = (From subdivisionEntity In dpc.SubdivisionEntities
                       Where subdivisionEntity.SubdivisionId = subdivisionEditItem.SubdivisionID Select subdivisionEntity).SingleOrDefault
            If se IsNot Nothing Then
                se.Notes = subdivisionEditItem.Notes
                se.Code = subdivisionEditItem.Code
                se.Condo = subdivisionEditItem.Condo
                se.JurisdictionId = subdivisionEditItem.JurisdictionId
                se.Name = subdivisionEditItem.Name
                se.Rge = subdivisionEditItem.Range
                se.Sec = subdivisionEditItem.Section
                se.Twp = subdivisionEditItem.Township
                se.CityId = subdivisionEditItem.CityId
                dpc.SaveChanges()
            End If

        End Using

    End Sub
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IncorrectlyCounted)>
    Public Sub UpdateTRSEntity(ByVal townshipRangeSectionEntity As TownshipRangeSectionEntity)
        Using dpc As New DocuProDataContext(_connectionString)
            ' Like UpdateLegal, every column is written from the detached entity; if no row has
            ' its key, SaveChanges affects zero rows and Entity Framework throws a concurrency
            ' exception.
            dpc.TownshipRangeSectionEntities.Attach(townshipRangeSectionEntity)
            dpc.Entry(townshipRangeSectionEntity).State = EntityState.Modified
            dpc.SaveChanges()

        End Using

    End Sub


End Class
End Namespace
