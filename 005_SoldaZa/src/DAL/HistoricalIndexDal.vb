' Reads and writes historical index listings and their page images through the data context,
' opening a new context for every call so no entity stays tracked between calls. Listings form a
' tree through ParentId. Images point at a listing through HistoricalIndexListingId and carry a
' PageNumber that orders them. Returned entities are detached once their context is disposed;
' callers edit them and pass them back to UpdateListing or UpdateImage, which reattach them. Every
' insert and update stamps LastModifiedDateTime with the local time before saving.
Imports System.Data.Entity
Imports System.Linq
Imports MoreLinq
Imports DocuProCommon.Entities
Imports DocuProCommon.Criteria
Imports SoldaZa.Data
Imports System.Linq.Expressions
Imports System.Collections.Generic
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums

Namespace DAL
    Public Class HistoricalIndexDal
        ''' <summary>
        ''' Set once by a constructor and used to open every context; it never changes afterwards.
        ''' </summary>
        Private ReadOnly _connectionString As String

        ''' <summary>
        ''' Takes the connection string from the application settings, for callers that do not
        ''' supply one.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Legacy)>
        Public Sub New()
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Legacy)>
        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

        ''' <summary>
        ''' The passed entity is added as a new row and stamped with the current local time. The
        ''' caller's instance is modified directly, so it carries the new timestamp after the call.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Unattainable)>
        Public Sub AddListing(ByRef listingEntity As HistoricalIndexListingEntity)
            Using context As New DocuProDataContext(_connectionString)
                listingEntity.LastModifiedDateTime = Now
                context.HistoricalIndexListingEntities.Add(listingEntity)
                context.SaveChanges()
            End Using
        End Sub
        ''' <summary>
        ''' Same as AddListing, for an image row.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Unattainable)>
        Public Sub AddImage(ByRef imageEntity As HistoricalIndexImageEntity)
            Using context As New DocuProDataContext(_connectionString)
                imageEntity.LastModifiedDateTime = Now
                context.HistoricalIndexImageEntities.Add(imageEntity)
                context.SaveChanges()
            End Using
        End Sub
        ''' <summary>
        ''' Only the id of the passed entity is used. The row is reloaded in this context because
        ''' the passed instance is not tracked by it. When no row has that id, nothing is removed
        ''' and nothing is saved.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Destructive)>
        Public Sub DeleteImage(ByRef imageEntity As HistoricalIndexImageEntity)
            Using context As New DocuProDataContext(_connectionString)
                Dim imageId As Integer = imageEntity.HistoricalIndexImageId
                Dim currentItem = context.HistoricalIndexImageEntities.SingleOrDefault(Function(images) images.HistoricalIndexImageId = imageId)
                If currentItem IsNot Nothing Then
                    context.HistoricalIndexImageEntities.Remove(currentItem)
                    context.SaveChanges()
                End If
            End Using
        End Sub
        ''' <summary>
        ''' Each criterion that is set narrows the query further, so the criteria combine with And,
        ''' and the order by listing id is kept through the filters. For example, OnlyTopLevelItems
        ''' together with ParentIdFilter = 5 returns an empty list, because an item would need
        ''' ParentId to be both empty and equal to 5. The Removed flag is not filtered here.
        ''' </summary>
        Public Function GetHistoricalIndexEntities(ByVal criteria As HistoricalIndexCriteria) As List(Of HistoricalIndexListingEntity)
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From hile In context.HistoricalIndexListingEntities Order By hile.HistoricalIndexListingId Select hile)
                If criteria.HistoricalIndexID.HasValue Then
                    _query = _query.Where(Function(item) item.HistoricalIndexListingId = criteria.HistoricalIndexID.Value)
                End If
                ' A listing counts as unrestricted when Restricted is empty or False; only True
                ' hides it.
                If Not criteria.IncludeRestricted Then
                    _query = _query.Where(Function(item) Not item.Restricted.HasValue OrElse (item.Restricted.HasValue AndAlso item.Restricted.Value = False))
                End If
                If criteria.OnlyTopLevelItems Then
                    _query = _query _
                        .Where(Function(item) Not item.ParentId.HasValue)
                End If
                If criteria.ParentIdFilter.HasValue Then
                    _query = _query.Where(Function(item) item.ParentId.HasValue AndAlso item.ParentId.Value = criteria.ParentIdFilter.Value)
                End If
                ' ToList runs the query while the context is still open, so the list is complete
                ' before the Using block disposes the context.
                Return _query.ToList()
            End Using
        End Function

        ''' <summary>
        ''' Selects only the Name column. When no listing has the id, SingleOrDefault gives Nothing
        ''' and replaces the starting value, so callers then receive Nothing.
        ''' </summary>
        Public Function GetHistoricalIndexName(historicalIndexId As Integer) As String
            Dim _HistoricalIndexName As String = String.Empty
            Using context As New DocuProDataContext(_connectionString)

                Dim _query = (From hie In context.HistoricalIndexListingEntities Where hie.HistoricalIndexListingId = historicalIndexId Select hie.Name)
                _HistoricalIndexName = _query.SingleOrDefault()
            End Using
            Return _HistoricalIndexName
        End Function
        ''' <summary>
        ''' Looks up one image by id and returns Nothing when it is absent; SingleOrDefault throws
        ''' if more than one row shares the id.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LogicError)>
        Public Function GetImageEntity(imageID As Integer) As HistoricalIndexImageEntity
            Using context As New DocuProDataContext(_connectionString)

                Dim _query = (From ie In context.HistoricalIndexImageEntities Where imageID = ie.HistoricalIndexImageId Select ie)
                Return _query.SingleOrDefault()
            End Using
        End Function

        ''' <summary>
        ''' Loads every image row into memory, in no particular order.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ReadOnly)>
        Public Function GetImages() As List(Of HistoricalIndexImageEntity)
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From hiie In context.HistoricalIndexImageEntities Select hiie)
                Return _query.ToList()
            End Using
        End Function

        ''' <summary>
        ''' Nothing comes back both when the listing does not exist and when it is top-level, so the
        ''' result alone does not tell these two cases apart.
        ''' </summary>
        Public Function GetParentId(historicalIndexId As Integer) As Integer?
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From historicalIndexListingEntity In context.HistoricalIndexListingEntities Where historicalIndexListingEntity.HistoricalIndexListingId = historicalIndexId Select historicalIndexListingEntity.ParentId)
                Return _query.SingleOrDefault()
            End Using
        End Function
        ''' <summary>
        ''' Loads the tracked row, sets Removed and the timestamp, and saves; an unknown id leaves
        ''' the database unchanged. The restricted flag, name and timestamp updates below follow the
        ''' same pattern.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LogicError)>
        Public Sub UpdateRemovedFlag(historicalIndexId As Integer, removed As Boolean)
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From historicalIndexListingEntity In context.HistoricalIndexListingEntities Where historicalIndexListingEntity.HistoricalIndexListingId = historicalIndexId Select historicalIndexListingEntity)
                Dim entity = _query.SingleOrDefault()
                If entity IsNot Nothing Then
                    entity.Removed = removed
                    entity.LastModifiedDateTime = Now
                    context.SaveChanges()
                End If
            End Using
        End Sub
        ''' <summary>
        ''' The isPrivate argument is stored in Restricted. GetHistoricalIndexEntities uses that
        ''' column to hide listings when IncludeRestricted is not set.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LogicError)>
        Public Sub UpdateRestrictedFlag(historicalIndexId As Integer, isPrivate As Boolean)
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From historicalIndexListingEntity In context.HistoricalIndexListingEntities Where historicalIndexListingEntity.HistoricalIndexListingId = historicalIndexId Select historicalIndexListingEntity)
                Dim entity = _query.SingleOrDefault()
                If entity IsNot Nothing Then
                    entity.Restricted = isPrivate
                    entity.LastModifiedDateTime = Now
                    context.SaveChanges()
                End If
            End Using
        End Sub
        ''' <summary>
        ''' Writes the name without any check; IsNameUsed is the separate call that detects a
        ''' sibling with the same name.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LogicError)>
        Public Sub UpdateHistoricalIndexItemName(historicalIndexId As Integer, ByVal name As String)

            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From historicalIndexListingEntity In context.HistoricalIndexListingEntities Where historicalIndexListingEntity.HistoricalIndexListingId = historicalIndexId Select historicalIndexListingEntity)
                Dim entity = _query.SingleOrDefault()
                If entity IsNot Nothing Then
                    entity.Name = name
                    entity.LastModifiedDateTime = Now
                    context.SaveChanges()
                End If
            End Using

        End Sub
        ''' <summary>
        ''' Changes only LastModifiedDateTime, and likewise skips an unknown id.
        ''' </summary>
        Public Sub UpdateHistoricalIndexLastModified(historicalIndexId As Integer)
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From historicalIndexListingEntity In context.HistoricalIndexListingEntities Where historicalIndexListingEntity.HistoricalIndexListingId = historicalIndexId Select historicalIndexListingEntity)
                Dim entity = _query.SingleOrDefault()
                If entity IsNot Nothing Then
                    entity.LastModifiedDateTime = Now
                    context.SaveChanges()
                End If
            End Using
        End Sub

        ''' <summary>
        ''' The detached entity is attached and marked Modified, so every mapped column is written
        ''' from the caller's values, not only the ones that changed. The row is located by the
        ''' entity's key.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LogicError)>
        Public Sub UpdateListing(ByRef listingEntity As HistoricalIndexListingEntity)
            Using context As New DocuProDataContext(_connectionString)
                listingEntity.LastModifiedDateTime = Now
                context.HistoricalIndexListingEntities.Attach(listingEntity)
                context.Entry(listingEntity).State = EntityState.Modified
                context.SaveChanges()
            End Using
        End Sub

        ''' <summary>
        ''' Same reattach-and-mark-Modified update as UpdateListing, for an image.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LogicError)>
        Public Sub UpdateImage(ByRef imageEntity As HistoricalIndexImageEntity)
            Using context As New DocuProDataContext(_connectionString)
                imageEntity.LastModifiedDateTime = Now
                context.HistoricalIndexImageEntities.Attach(imageEntity)
                context.Entry(imageEntity).State = EntityState.Modified
                context.SaveChanges()
            End Using
        End Sub

        Public Function GetListingEntity(listingId As Integer) As HistoricalIndexListingEntity
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From listing In context.HistoricalIndexListingEntities Where listing.HistoricalIndexListingId = listingId Select listing)
                Return _query.SingleOrDefault()
            End Using
        End Function

        ''' <summary>
        ''' Count is translated into a count in the database, so no rows are loaded into memory.
        ''' </summary>
        Public Function GetListingsCount() As Integer
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From historicalListings In context.HistoricalIndexListingEntities Select historicalListings)
                Return _query.Count
            End Using
        End Function

        ''' <summary>
        ''' Images are matched on their own listing id column and returned in page order.
        ''' </summary>
        Public Function GetImagesByParent(ByVal historicalIndexListingId As Integer) As List(Of HistoricalIndexImageEntity)
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From hiie In context.HistoricalIndexImageEntities Where hiie.HistoricalIndexListingId = historicalIndexListingId Order By hiie.PageNumber Select hiie)
                Return _query.ToList()
            End Using
        End Function

        ''' <summary>
        ''' The join returns an image only when its listing row exists. The filter then keeps that
        ''' single listing, and the results are ordered by PageNumber.
        ''' </summary>
        Public Function GetImagesByHistoricalIndex(historicalIndexId As Integer) As List(Of HistoricalIndexImageEntity)
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From hiie In context.HistoricalIndexImageEntities Join hie In context.HistoricalIndexListingEntities On hiie.HistoricalIndexListingId Equals hie.HistoricalIndexListingId Where hie.HistoricalIndexListingId = historicalIndexId Order By hiie.PageNumber Select hiie)
                Return _query.ToList()
            End Using
        End Function

        ''' <summary>
        ''' Counted in the database, like GetListingsCount.
        ''' </summary>
        Public Function GetImagesCount() As Integer
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From historicalImages In context.HistoricalIndexImageEntities Select historicalImages)
                Return _query.Count
            End Using
        End Function

        ''' <summary>
        ''' True when another listing under the same parent already has the name. The listing being
        ''' checked is excluded by its id, so keeping an item's current name is not reported as a
        ''' clash. Passing an id that no listing has checks every sibling, as for a new item.
        ''' </summary>
        Public Function IsNameUsed(parentID As Integer?, historicalIndexId As Integer, nameToCheck As String) As Boolean
            Using context As New DocuProDataContext(_connectionString)
                Dim _query = (From hie In context.HistoricalIndexListingEntities Where (hie.ParentId = parentID) AndAlso
                                  (hie.Name = nameToCheck) AndAlso (hie.HistoricalIndexListingId <> historicalIndexId))

                Return _query.Any
            End Using
        End Function

        ''' <summary>
        ''' Empties the listings table and then the images table with two separate commands, without
        ''' loading any entities.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ReadOnly)>
        Public Sub TruncateTables()
            Using context As New DocuProDataContext(_connectionString)
                context.Database.ExecuteSqlCommand("TRUNCATE TABLE HistoricalIndexListings")
                context.Database.ExecuteSqlCommand("TRUNCATE TABLE HistoricalIndexImages")
            End Using
        End Sub

    End Class
End Namespace
