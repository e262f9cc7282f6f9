' Stores, reads and counts book vault items and their page images through an Entity Framework
' context. Each public method opens its own DocuProDataContext on the stored connection string,
' runs one query or save, and disposes the context, so calls share no state beyond that string and
' need no set order. Single-column updates load the row by id and do nothing when no row matches,
' while the whole-entity updates attach the caller's object and mark it Modified. List reads start
' from one query and add a Where for each criteria flag before ToList runs it against the
' database.
Imports System.Collections.Generic
Imports System.Data.Entity
Imports System.Linq
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports SoldaZa.Data

Namespace DAL
Public Class BookVaultDal

#Region " Class Level Variables "

    ''' <summary>
    ''' Set once by a constructor and never changed afterwards, so every context this class opens
    ''' targets the same database.
    ''' </summary>
    Private ReadOnly _connectionString As String

#End Region

#Region " Constructors "

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughCode)>
    Public Sub New()
        ' The parameterless constructor takes the connection string from the application settings,
        ' while the overload lets a caller point the class at a different database.
        Me._connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughCode)>
    Public Sub New(connectionString As String)
        Me._connectionString = connectionString
    End Sub

#End Region

#Region " Public Methods "

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccessor)>
    Public Sub AddBookVault(ByRef vaultEntity As BookVaultEntity)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            objDocuProDataContext.BookVaultEntities.Add(vaultEntity)
            objDocuProDataContext.SaveChanges()

        End Using

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccessor)>
    Public Sub AddBookVaultImage(ByRef imageEntity As BookVaultImageEntity)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            objDocuProDataContext.BookVaultImageEntities.Add(imageEntity)
            objDocuProDataContext.SaveChanges()

        End Using

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseDeleter)>
    Public Sub DeleteImage(ByRef imageEntity As BookVaultImageEntity)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim bookVaultImagesId As Integer = imageEntity.BookVaultImagesID

            Dim bookVaultImageEntityToDelete = (From images In objDocuProDataContext.BookVaultImageEntities
                                                Where images.BookVaultImagesID = bookVaultImagesId).SingleOrDefault

            If bookVaultImageEntityToDelete IsNot Nothing Then
                objDocuProDataContext.BookVaultImageEntities.Remove(bookVaultImageEntityToDelete)
                objDocuProDataContext.SaveChanges()
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Returns Nothing both when no item has this id and when the item has no parent, so callers
    ''' cannot tell those two cases apart from the result.
    ''' </summary>
    Public Function GetParentId(bookVaultId As Integer) As Integer?

        Dim parentId As Integer?

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            parentId = (From bookVaultEntity In objDocuProDataContext.BookVaultEntities
                        Where bookVaultEntity.BookVaultID = bookVaultId
                        Select parentValue = bookVaultEntity.ParentID).SingleOrDefault()

        End Using

        Return parentId

    End Function

    ''' <summary>
    ''' True when at least one item names this id as its parent and has Active set to True. Children
    ''' whose Active is null or False do not count, and the Removed flag is not consulted.
    ''' </summary>
    Public Function HasActiveChildren(bookVaultId As Integer) As Boolean

        Dim hasChildren As Boolean

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            hasChildren = (From bve In objDocuProDataContext.BookVaultEntities
                           Where bve.ParentID = bookVaultId And bve.Active.HasValue AndAlso bve.Active
                           Select bve.ParentID).Any()

        End Using

        Return hasChildren

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdater)>
    Public Sub UpdateRemovedFlag(bookVaultID As Integer, removed As Boolean)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim bookVaultEntityToUpdate = (From bookVaultEntity In objDocuProDataContext.BookVaultEntities
                                           Where bookVaultEntity.BookVaultID = bookVaultID).SingleOrDefault()

            If bookVaultEntityToUpdate IsNot Nothing Then
                bookVaultEntityToUpdate.Removed = removed
                objDocuProDataContext.SaveChanges()
            End If

        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdater)>
    Public Sub UpdateRestrictedFlag(bookVaultId As Integer, isPrivate As Boolean)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim bookVaultEntityToUpdate = (From bookVaultEntity In objDocuProDataContext.BookVaultEntities
                                           Where bookVaultEntity.BookVaultID = bookVaultId).SingleOrDefault()

            If bookVaultEntityToUpdate IsNot Nothing Then
                bookVaultEntityToUpdate.Restricted = isPrivate
                objDocuProDataContext.SaveChanges()
            End If

        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdater)>
    Public Sub UpdateBookVault(ByRef vaultEntity As BookVaultEntity)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            objDocuProDataContext.BookVaultEntities.Attach(vaultEntity)
            objDocuProDataContext.Entry(vaultEntity).State = EntityState.Modified
            objDocuProDataContext.SaveChanges()

        End Using

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdater)>
    Public Sub UpdateBookVaultImage(ByRef imageEntity As BookVaultImageEntity)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            objDocuProDataContext.BookVaultImageEntities.Attach(imageEntity)
            objDocuProDataContext.Entry(imageEntity).State = EntityState.Modified
            objDocuProDataContext.SaveChanges()

        End Using

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdater)>
    Public Sub UpdateBookVaultItemName(bookVaultID As Integer, name As String)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim bookVaultEntityToUpdate = (From bookVaultEntity In objDocuProDataContext.BookVaultEntities
                                           Where bookVaultEntity.BookVaultID = bookVaultID).SingleOrDefault()

            If bookVaultEntityToUpdate IsNot Nothing Then
                bookVaultEntityToUpdate.Name = name
                objDocuProDataContext.SaveChanges()
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Returns Nothing when no item has the id. The entity outlives the context that loaded it, so
    ''' it is no longer tracked.
    ''' </summary>
    Public Function GetBookVaultEntity(bookVaultId As Integer) As BookVaultEntity

        Dim listingToReturn As BookVaultEntity

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            listingToReturn = (From listing In objDocuProDataContext.BookVaultEntities
                               Where listing.BookVaultID = bookVaultId
                               Select listing).SingleOrDefault()
        End Using

        Return listingToReturn

    End Function

    ''' <summary>
    ''' Starts from all items sorted by id, and each criteria setting narrows the query further.
    ''' With IncludeInactive and IncludeRestricted False and OnlyTopLevelItems True, only items that
    ''' are Active True, not Restricted and have no ParentID come back. Setting OnlyTopLevelItems
    ''' together with ParentIdFilter gives an empty list, since one requires no parent and the other
    ''' requires one.
    ''' </summary>
    Public Function GetBookVaultEntities(criteria As BookVaultCriteria) As List(Of BookVaultEntity)

        Dim bookVaultEntitiesToReturn As List(Of BookVaultEntity)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim list = (From bve In objDocuProDataContext.BookVaultEntities
                        Order By bve.BookVaultID
                        Select bve)

            ' When BookVaultID is given, the result holds at most that one item, and the other
            ' filters can still remove it.
            If criteria.BookVaultID IsNot Nothing Then
                list = From item In list Where item.BookVaultID = criteria.BookVaultID.Value
            End If

            If criteria.IncludeInactive = False Then
                list = From item In list Where item.Active.HasValue AndAlso item.Active.Value
            End If

            If criteria.IncludeRestricted = False Then
                list = From item In list Where Not item.Restricted
            End If

            If criteria.OnlyTopLevelItems = True Then
                list = From item In list Where Not item.ParentID.HasValue
            End If

            If criteria.ParentIdFilter.HasValue Then
                list = From item In list Where item.ParentID.HasValue AndAlso item.ParentID.Value = criteria.ParentIdFilter.Value
            End If

            bookVaultEntitiesToReturn = list.ToList()

        End Using

        Return bookVaultEntitiesToReturn

    End Function

    ''' <summary>
    ''' The String.Empty start value is always replaced by the query result, so an unknown id
    ''' returns Nothing rather than an empty string.
    ''' </summary>
    Public Function GetBookVaultName(bookVaultID As Integer) As String

        Dim nameToReturn As String = String.Empty

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            nameToReturn = (From bve In objDocuProDataContext.BookVaultEntities
                            Where bve.BookVaultID = bookVaultID
                            Select bve.Name).SingleOrDefault()

        End Using

        Return nameToReturn

    End Function

    ''' <summary>
    ''' Counts every item row regardless of its Active, Restricted or Removed values.
    ''' </summary>
    Public Function GetVaultCount() As Integer

        Dim countToReturn As Integer

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim query = From bookVaults In objDocuProDataContext.BookVaultEntities
                        Select bookVaults

            countToReturn = query.Count()

        End Using

        Return countToReturn

    End Function

    ''' <summary>
    ''' Returns the images that belong to the children of the parent in ParentIdFilter. Each image
    ''' is joined to its item, and the Active and Restricted filters are applied to that item, not
    ''' to the image. Sorting is by PageNumber alone, so pages from different children are mixed by
    ''' page number. BookVaultID and OnlyTopLevelItems in the criteria are ignored here.
    ''' </summary>
    Public Function GetImagesByParent(criteria As BookVaultCriteria) As List(Of BookVaultImageEntity)

        Dim imagesToReturn As List(Of BookVaultImageEntity)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim imagesWithBookVaultEntity = From bvie In objDocuProDataContext.BookVaultImageEntities
                                            Join bve In objDocuProDataContext.BookVaultEntities On bvie.BookVaultID Equals CInt(bve.BookVaultID)
                                            Where bve.ParentID = criteria.ParentIdFilter
                                            Order By bvie.PageNumber
                                            Select image = bvie, bv = bve

            If criteria.IncludeInactive = False Then
                imagesWithBookVaultEntity = From item In imagesWithBookVaultEntity Where item.bv.Active.HasValue AndAlso item.bv.Active.Value
            End If

            If criteria.IncludeRestricted = False Then
                imagesWithBookVaultEntity = From item In imagesWithBookVaultEntity Where Not item.bv.Restricted
            End If

            imagesToReturn = (From item In imagesWithBookVaultEntity
                              Select item.image).ToList()

        End Using

        Return imagesToReturn

    End Function

    ''' <summary>
    ''' Returns all images of one item in page order, with no Active or Restricted filtering. An
    ''' unknown id gives an empty list.
    ''' </summary>
    Public Function GetImagesByBookVault(bookVaultId As Integer) As List(Of BookVaultImageEntity)

        Dim imagesToReturn As List(Of BookVaultImageEntity)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim images = From bvie In objDocuProDataContext.BookVaultImageEntities
                         Join bve In objDocuProDataContext.BookVaultEntities On bvie.BookVaultID Equals CInt(bve.BookVaultID)
                         Where bve.BookVaultID = bookVaultId
                         Order By bvie.PageNumber
                         Select bvie

            imagesToReturn = images.ToList()

        End Using

        Return imagesToReturn

    End Function

    ''' <summary>
    ''' Counts every image row in the table.
    ''' </summary>
    Public Function GetImagesCount() As Integer

        Dim countToReturn As Integer

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim query = From bookVaultImages In objDocuProDataContext.BookVaultImageEntities
                        Select bookVaultImages
            countToReturn = query.Count()

        End Using

        Return countToReturn

    End Function

    ''' <summary>
    ''' Checks whether a sibling already uses this name. When renaming, pass the item's own id as
    ''' bookVaultIdToIgnore so the item does not match itself. For example, parent 5, ignore 12 and
    ''' "Ledger" returns True only if an item other than 12 under parent 5 is named Ledger. The name
    ''' is compared in the database, so case handling follows its collation.
    ''' </summary>
    Public Function IsNameUsed(parentID As Integer?, bookVaultIdToIgnore As Integer, nameToCheck As String) As Boolean

        Dim nameIsUsed As Boolean

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            nameIsUsed = (From bve In objDocuProDataContext.BookVaultEntities
                          Where bve.ParentID = parentID AndAlso bve.Name = nameToCheck AndAlso bve.BookVaultID <> bookVaultIdToIgnore).Any()

        End Using

        Return nameIsUsed

    End Function

#End Region

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.MigratedFromSql)>
    Public Sub TruncateTables()

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            objDocuProDataContext.Database.ExecuteSqlCommand("TRUNCATE TABLE BookVault")
            objDocuProDataContext.Database.ExecuteSqlCommand("TRUNCATE TABLE BookVaultImages")

        End Using

    End Sub

End Class
End Namespace
