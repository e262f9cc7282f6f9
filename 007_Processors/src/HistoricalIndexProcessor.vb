' Manages historical index listings and their page images. It saves and deletes records through a
' lazily created data-access object, renames image files on disk, and exports the index either as
' two XML summary files or as a folder tree of copied images that can be zipped. The folder export
' and GetExportMax walk the same listing tree with one shared criteria object that they change as
' they descend, so the progress total and the per-image progress events line up. Image files live
' under the configured resource path, in an Images folder, at each image's RelativePath and
' FileName, and several methods keep database rows and those files in step.
Imports DocuProCommon.Core.Extensions
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports System.IO
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.iDocSync
Imports Ionic.Zip
Imports DocuProCommon.Arguments
Imports DocuProCommon.Events
Imports Microsoft.Practices.Prism

Public Class HistoricalIndexProcessor

    Private Const IMAGE_DIRECTORY As String = "Images"
    ''' <summary>
    ''' Neither data-access object is built until its Value is first read. Both factories read
    ''' _connectionString at that moment, and the constructors set it before any call can reach
    ''' Value.
    ''' </summary>
    Private _historicalIndexDal As Lazy(Of SoldaZa.DAL.HistoricalIndexDal)
    ''' <summary>
    ''' Used only to read the resource_path option during the folder export.
    ''' </summary>
    Private _optionsDal As Lazy(Of SoldaZa.DAL.OptionsDal)
    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Properties)>
    Public Sub New()
        _InitializeDals()
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Properties)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
        _InitializeDals()
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.CallsToOtherLibraries)>
    Public Function ExportHistoricalIndexInformation(exportPath As String) As iDocHistoricalIndexExportResults
        ' Errors are collected in the result instead of being thrown, so a failure in either step
        ' is reported to the caller and never raised.
        Dim resultsToReturn As New iDocHistoricalIndexExportResults
        Dim historicListingPath As String = Path.Combine(exportPath, "historic.xml")
        Dim historicImagesPath As String = Path.Combine(exportPath, "historic_images.xml")

        Try

            Dim dbListings = _historicalIndexDal.Value.GetHistoricalIndexEntities(New HistoricalIndexCriteria)

            Dim listings As New HistoricalIndexListings
            ' A null Restricted becomes the text "false" and a null ParentId becomes 0, so a
            ' top-level listing exports ParentId 0. For example, Restricted True gives "true".
            listings.Listings = dbListings.Select(Function(item) New HistoricalIndexExportListing With {.HistoricalIndexListingId = item.HistoricalIndexListingId,
                                                                                                       .Name = item.Name,
                                                                                                       .IsRestricted = If(item.Restricted, False).ToString().ToLower(),
                                                                                                       .ParentId = If(item.ParentId, 0)}).ToList()

            ' An empty listing set writes no file, yet the count below is still set, to 0.
            If listings.Listings.Any() Then File.WriteAllText(historicListingPath, listings.ToXml())
            resultsToReturn.ExportedDocumentCount = dbListings.Count

        Catch ex As Exception
            resultsToReturn.Errors.Add(String.Format("Exception occurred exporting Historical Index listings file: {0}", ex.ToString()))
        End Try

        ' Images are exported only when the listings step added no error, so a failed listings
        ' file also leaves historic_images.xml unwritten.
        If Not resultsToReturn.Errors.Any() Then

            Try

                Dim dbImages = _historicalIndexDal.Value.GetImages()

                Dim images As New HistoricalIndexImages
                images.Images = dbImages.Select(Function(item) New HistoricalIndexImageRecord With {.HistoricalIndexListingId = item.HistoricalIndexListingId.ToString(),
                                                                                                  .FileName = item.FileName,
                                                                                                  .RelativePath = item.RelativePath,
                                                                                                  .PageNumber = item.PageNumber.ToString()}).ToList()
                If images.Images.Any() Then File.WriteAllText(historicImagesPath, images.ToXml())
                resultsToReturn.ExportedImageCount = dbImages.Count

            Catch ex As Exception
                resultsToReturn.Errors.Add(String.Format("Exception occurred exporting Historical Index images file: {0}", ex.ToString()))
            End Try
        End If

        Return resultsToReturn
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestWrappers)>
    Public Function GetParentId(historicalIndexId As Integer) As Integer?
        Return _historicalIndexDal.Value.GetParentId(historicalIndexId)
    End Function

    Public Sub SaveListing(ByRef listingEntity As HistoricalIndexListingEntity)

        ' An Id of 0 marks a record that is not yet stored, so it is added; any other Id updates
        ' the existing row. SaveImage below uses the same rule.
        If listingEntity.HistoricalIndexListingId = 0 Then
            _historicalIndexDal.Value.AddListing(listingEntity)
        Else
            _historicalIndexDal.Value.UpdateListing(listingEntity)
        End If

    End Sub

    Public Sub SaveImage(ByRef imageEntity As HistoricalIndexImageEntity)

        If imageEntity.HistoricalIndexImageId = 0 Then
            _historicalIndexDal.Value.AddImage(imageEntity)
        Else
            _historicalIndexDal.Value.UpdateImage(imageEntity)
        End If

    End Sub

    Public Sub DeleteListingImages(historicalIndexListingId As Integer, resourcePath As String)

        ' Each image is passed to DeleteImage, so its row and its file on disk are removed
        ' together.
        Dim images = _historicalIndexDal.Value.GetImagesByParent(historicalIndexListingId)
        For Each image In images
            DeleteImage(image, resourcePath)
        Next

    End Sub

    Public Sub DeleteImage(ByRef imageEntity As HistoricalIndexImageEntity, resourcePath As String)
        ' The row is deleted before the file. If File.Delete throws, for example because the
        ' folder is missing, the row is already gone. A file that is missing from an existing
        ' folder raises no error.
        _historicalIndexDal.Value.DeleteImage(imageEntity)

        File.Delete(Path.Combine(resourcePath, IMAGE_DIRECTORY, imageEntity.RelativePath, imageEntity.FileName))
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.CallsToOtherLibraries)>
    Public Sub ExportHistoricalIndex(args As ExportHistoricalIndexArgs)

        ' With a HistoricalIndexId only that listing is selected; without one every top-level
        ' listing is. GetExportMax repeats this setup so that both count the same images.
        Dim criteria As New HistoricalIndexCriteria
        criteria.IncludeRestricted = args.IncludeRestricted

        If args.HistoricalIndexId.HasValue Then
            criteria.HistoricalIndexID = args.HistoricalIndexId.Value
        Else
            criteria.OnlyTopLevelItems = True
        End If

        Dim topLevelEntities = _historicalIndexDal.Value.GetHistoricalIndexEntities(criteria)

        Dim fullPath As String

        ' When one listing is chosen and it has a parent, its ancestors' names become the leading
        ' folders. For example, listing C under B under top-level A is exported to
        ' Historical_Index\A\B\C.
        If Not topLevelEntities.Any OrElse
               Not topLevelEntities(0).ParentId.HasValue OrElse
               Not topLevelEntities(0).ParentId.HasValue Then
            fullPath = String.Empty
        Else
            fullPath = _GetHistoricalIndexParentPath(topLevelEntities(0).ParentId.Value)
        End If

        Dim startingDirectory As DirectoryInfo

        ' The combined path is written back into args, so after the call the caller's object holds
        ' the Historical_Index folder.
        args.ExportPath = Path.Combine(args.ExportPath, "Historical_Index")

        If Directory.Exists(args.ExportPath) Then
            startingDirectory = New DirectoryInfo(args.ExportPath)
            'Clean up anything apparently not zipped and left behind from an failed attempt
            _TraverseDirectory(startingDirectory)
        End If

        Directory.CreateDirectory(args.ExportPath)

        startingDirectory = New DirectoryInfo(args.ExportPath)

        ' From here on, child listings are selected by ParentIdFilter. The same criteria object is
        ' handed to the recursion, which also clears HistoricalIndexID on its first call.
        criteria.OnlyTopLevelItems = False

        For Each entity As HistoricalIndexListingEntity In topLevelEntities
            criteria.ParentIdFilter = entity.HistoricalIndexListingId

            Dim subEntities = _historicalIndexDal.Value.GetHistoricalIndexEntities(criteria)

            Dim newPath As String
            ' Both branches give the same folder name. Invalid Windows characters in the listing
            ' name are replaced with underscores.
            If subEntities.Any() Then
                newPath = Path.Combine(args.ExportPath, fullPath, entity.Name.ReplaceInvalidWindowsCharacters("_"))
                Directory.CreateDirectory(newPath)
            Else
                newPath = Path.Combine(args.ExportPath, fullPath, entity.Name.ReplaceInvalidWindowsCharacters("_"))
                If Not Directory.Exists(newPath) Then
                    Directory.CreateDirectory(newPath)
                End If
            End If

            _RecurseHistoricalIndexEntitiesForExport(criteria, newPath)
        Next

        If args.CreateZip Then

            Using zip As New ZipFile

                ' The archive name carries the current day, for example HistoricalIndexExport_
                ' plus yyyyMMdd and .zip.
                Dim zipFileName = String.Format("HistoricalIndexExport_{0}.zip", Now.ToString("yyyyMMdd"))

                ' The names of .zip files already in the export folder are read before the folder
                ' is added, so that entries with those names can be dropped from the archive.
                Dim existingZipFiles = startingDirectory.GetFiles().Where(
                    Function(fileInfo) fileInfo.Extension.Equals(".zip", StringComparison.OrdinalIgnoreCase)).Select(
                        Function(fileInfo) fileInfo.Name).ToList()


                ' The whole export folder is added under a Historical_Index folder inside the
                ' archive, and the archive is saved into that same export folder.
                zip.AddDirectory(args.ExportPath, "Historical_Index")
                zip.RemoveEntries(existingZipFiles)
                zip.Save(Path.Combine(args.ExportPath, zipFileName))

                ' After the save, every subfolder of the export folder is deleted along with its
                ' contents, along with any .tif* files at its root. The zip itself stays.
                Dim dirs = startingDirectory.GetDirectories()

                For Each subFolder In dirs

                    Dim files = subFolder.GetFiles("*.tif*")

                    For Each fileInfo In files
                        fileInfo.Delete()
                    Next

                    subFolder.Delete(True)

                Next

                Dim rootFiles = startingDirectory.GetFiles("*.tif*")

                For Each fileInfo In rootFiles
                    fileInfo.Delete()
                Next

            End Using

        End If

    End Sub

    Public Sub FixFileNames(historicalIndexListingId As Integer, resourcePath As String)

        Dim images = _historicalIndexDal.Value.GetImagesByParent(historicalIndexListingId)

        For Each image In images

            Dim fileInfo As New FileInfo(Path.Combine(resourcePath, IMAGE_DIRECTORY, image.RelativePath, image.FileName))
            Dim tempName As String = String.Format("Temp{0}-{1}{2}", historicalIndexListingId, image.PageNumber.ToString.PadLeft("4", "0"), fileInfo.Extension)

            ' Each move is followed by an update of the row, so the stored FileName tracks the
            ' file on disk. If a move fails midway, the images already handled keep their Temp
            ' names in both places.
            File.Move(fileInfo.FullName, Path.Combine(resourcePath, IMAGE_DIRECTORY, image.RelativePath, tempName))

            image.FileName = tempName
            _historicalIndexDal.Value.UpdateImage(image)

        Next

        For Each image In images
            Dim fileInfo As New FileInfo(Path.Combine(resourcePath, IMAGE_DIRECTORY, image.RelativePath, image.FileName))
            ' The final name is the listing id, a dash, the page number padded to four digits, and
            ' the original extension. For example, listing 42, page 7, .tif gives 42-0007.tif.
            Dim newName As String = String.Format("{0}-{1}{2}", historicalIndexListingId, image.PageNumber.ToString.PadLeft("4", "0"), fileInfo.Extension)

            File.Move(fileInfo.FullName, Path.Combine(resourcePath, IMAGE_DIRECTORY, image.RelativePath, newName))

            image.FileName = newName
            _historicalIndexDal.Value.UpdateImage(image)
        Next

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestWrappers)>
    Public Function GetListingsCount() As Integer
        Return _historicalIndexDal.Value.GetListingsCount()
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestWrappers)>
    Public Function GetExportMax(args As ExportHistoricalIndexArgs) As Integer

        Dim retVal As Integer
        Dim criteria As New HistoricalIndexCriteria
        criteria.IncludeRestricted = args.IncludeRestricted

        If args.HistoricalIndexId.HasValue Then
            criteria.HistoricalIndexID = args.HistoricalIndexId.Value
        Else
            criteria.OnlyTopLevelItems = True
        End If

        Dim topLevelEntities = _historicalIndexDal.Value.GetHistoricalIndexEntities(criteria)

        criteria.OnlyTopLevelItems = False

        For Each entity As HistoricalIndexListingEntity In topLevelEntities
            criteria.ParentIdFilter = entity.HistoricalIndexListingId
            ' Each top-level listing's count includes its own images and those of all listings
            ' below it.
            retVal += _RecurseHistoricalIndexEntitiesForExportMaxCount(criteria)
        Next

        Return retVal
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestWrappers)>
    Public Function GetImagesCount() As Integer
        Return _historicalIndexDal.Value.GetImagesCount()
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestWrappers)>
    Public Function IsNameUsed(parentID? As Integer, historicalIndexId As Integer, nameToCheck As String) As Boolean
        Return _historicalIndexDal.Value.IsNameUsed(parentID, historicalIndexId, nameToCheck)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestWrappers)>
    Public Sub TruncateTables()
        _historicalIndexDal.Value.TruncateTables()
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestWrappers)>
    Public Sub UpdateRemovedFlag(historicalIndexId As Integer, removed As Boolean)
        _historicalIndexDal.Value.UpdateRemovedFlag(historicalIndexId, removed)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestWrappers)>
    Public Sub UpdateRestrictedFlag(historicalIndexId As Integer, isPrivate As Boolean)
        _historicalIndexDal.Value.UpdateRestrictedFlag(historicalIndexId, isPrivate)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestWrappers)>
    Public Sub UpdateHistoricalIndexItemName(historicalIndexId As Integer, name As String)
        _historicalIndexDal.Value.UpdateHistoricalIndexItemName(historicalIndexId, name)
    End Sub

#Region "Private Methods"

    Private Function _GetHistoricalIndexParentPath(parentId As Integer) As String
        ' Walks upward from parentId, putting each ancestor's name in front of the path built so
        ' far. It stops at a listing with no ParentId or at an id with no row. For example,
        ' starting at B whose parent is A gives "B" and then "A\B".
        Dim combinedPath = String.Empty

        Dim searchParentId? As Integer = parentId

        Do While searchParentId.HasValue

            Dim parentEntity = _historicalIndexDal.Value.GetListingEntity(searchParentId.Value)

            If parentEntity Is Nothing Then
                Exit Do
            Else
                searchParentId = parentEntity.ParentId
                combinedPath = Path.Combine(parentEntity.Name.ReplaceInvalidWindowsCharacters("_"), combinedPath)
            End If
        Loop

        Return combinedPath
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Properties)>
    Private Sub _InitializeDals()

        _historicalIndexDal = New Lazy(Of SoldaZa.DAL.HistoricalIndexDal)(Function() _LoadHistoricalIndexDal())
        _optionsDal = New Lazy(Of SoldaZa.DAL.OptionsDal)(Function() _LoadOptionsDal())

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Properties)>
    Private Function _LoadHistoricalIndexDal() As SoldaZa.DAL.HistoricalIndexDal
        ' A null, empty or whitespace connection string falls back to the data-access object's
        ' parameterless constructor. _LoadOptionsDal follows the same rule.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New SoldaZa.DAL.HistoricalIndexDal
        Else
            Return New SoldaZa.DAL.HistoricalIndexDal(_connectionString)
        End If
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Properties)>
    Private Function _LoadOptionsDal() As SoldaZa.DAL.OptionsDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New SoldaZa.DAL.OptionsDal
        Else
            Return New SoldaZa.DAL.OptionsDal(_connectionString)
        End If
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FileSystemAccess)>
    Private Sub _RecurseHistoricalIndexEntitiesForExport(criteria As HistoricalIndexCriteria, basePath As String)
        ' The parent id is captured before the loop below changes ParentIdFilter on the shared
        ' criteria. The images read after the loop therefore still belong to this listing and not
        ' to the last child visited.
        Dim parentId = criteria.ParentIdFilter.Value

        ' The resource path option is read again on every recursive call.
        Dim resourcePath As String = _optionsDal.Value.GetOptionValue(New OptionCriteria("resource_path"))
        Dim imagesPath As String = Path.Combine(resourcePath, IMAGE_DIRECTORY)
        ' Only the first call sees the chosen listing's id. Clearing it lets child queries select
        ' by parent alone, and the fallback below can only fire at that first level.
        Dim refId = criteria.HistoricalIndexID
        criteria.HistoricalIndexID = Nothing

        Dim subEntities = _historicalIndexDal.Value.GetHistoricalIndexEntities(criteria)

        For Each subEntity In subEntities
            Dim newPath = Path.Combine(basePath, subEntity.Name.ReplaceInvalidWindowsCharacters("_"))
            Directory.CreateDirectory(newPath)

            criteria.ParentIdFilter = subEntity.HistoricalIndexListingId

            _RecurseHistoricalIndexEntitiesForExport(criteria, newPath)
        Next

        Dim images As List(Of HistoricalIndexImageEntity) = _historicalIndexDal.Value.GetImagesByParent(parentId)

        ' When the chosen listing has no images by parent, its images are looked up by historical
        ' index id instead.
        If images.Count = 0 AndAlso refId.HasValue Then
            images = _historicalIndexDal.Value.GetImagesByHistoricalIndex(refId.Value)
        End If

        For Each imageEntity In images
            Dim imagePath As String = Path.Combine(imagesPath, imageEntity.RelativePath, imageEntity.FileName)

            Dim listingName = _historicalIndexDal.Value.GetHistoricalIndexName(imageEntity.HistoricalIndexListingId)
            ' A trailing backslash is made sure of, so the last folder of RelativePath is taken
            ' with or without one.
            Dim historicalIndexName = (imageEntity.RelativePath.TrimEnd("\"c) & "\").Split("\"c)
            ' For example, RelativePath Vol1\Box12\ splits into Vol1, Box12 and an empty item, so
            ' Box12 is taken. With listing name Minutes and page 7 this gives Box12-Minutes-0007.
            ' An empty RelativePath yields an empty first part.
            Dim newFileName = String.Format("{0}-{1}-{2}", historicalIndexName(historicalIndexName.Length - 2).ReplaceInvalidWindowsCharacters("_"), listingName.ReplaceInvalidWindowsCharacters("_"), imageEntity.PageNumber.ToString("D4"))
            Dim imageFileInfo = New FileInfo(imagePath)
            Dim archivedFilePath As String = Path.Combine(basePath, String.Format("{0}{1}", newFileName, imageFileInfo.Extension))

            If Not Directory.Exists(basePath) Then
                Directory.CreateDirectory(basePath)
            End If

            If File.Exists(imagePath) Then
                ' A missing source file is skipped silently. File.Copy does not overwrite, so it
                ' throws when two images map to the same target name in one folder.
                File.Copy(imagePath, archivedFilePath)
            End If
            ' A progress event with the value 0 is published once for each exported image.
            DocuProCommon.Core.DocuProCommonModule.DocuProEventAggregator.GetEvent(Of HistoricalIndexExportProgressChanged)().Publish(0)
        Next

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.CallsToOtherLibraries)>
    Private Sub _TraverseDirectory(di As DirectoryInfo)
        ' Children are handled before their parent, so each folder's files are gone before the
        ' folder itself is deleted.
        For Each subFolder In di.GetDirectories()
            _TraverseDirectory(subFolder)
        Next

        CleanAllFilesInDirectory(di)

        If di.GetFiles().Count() = 0 Then

            Try

                'Delete the directory AND ALL it's files (including subdirectories and their files.)
                di.Delete(True)

            Catch ex As Exception

                'Purposely swallowing exception.

            End Try

        End If
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.CallsToOtherLibraries)>
    Private Sub CleanAllFilesInDirectory(DirectoryToClean As DirectoryInfo)

        For Each oFile In DirectoryToClean.GetFiles()

            ' Clearing the read-only flag lets the delete succeed on read-only files, which would
            ' otherwise throw.
            oFile.IsReadOnly = False
            oFile.Delete()
            ' Waits 50 ms after each file, so cleanup time grows with the file count. For example,
            ' 200 files add about 10 seconds.
            Threading.Thread.Sleep(50)

        Next

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.CallsToOtherLibraries)>
    Private Function _RecurseHistoricalIndexEntitiesForExportMaxCount(criteria As HistoricalIndexCriteria) As Integer
        Dim parentId = criteria.ParentIdFilter
        Dim refId = criteria.HistoricalIndexID
        criteria.HistoricalIndexID = Nothing

        Dim retVal As Integer

        Dim subEntities = _historicalIndexDal.Value.GetHistoricalIndexEntities(criteria)

        For Each subEntity In subEntities
            criteria.ParentIdFilter = subEntity.HistoricalIndexListingId
            retVal += _RecurseHistoricalIndexEntitiesForExportMaxCount(criteria)
        Next

        Dim images As List(Of HistoricalIndexImageEntity) = _historicalIndexDal.Value.GetImagesByParent(parentId.Value)

        If images.Count = 0 AndAlso refId.HasValue Then
            images = _historicalIndexDal.Value.GetImagesByHistoricalIndex(refId.Value)
        End If

        retVal += images.Count

        Return retVal
    End Function

#End Region

End Class
