' Manages book vault items and their images through BookVaultDal. It also exports a vault tree to
' disk as nested folders of copied image files, optionally zipped. Saves choose add or update by
' whether the entity ID is 0, and deleting an image removes its database record before its file.
' Export selects one vault or all top-level vaults, clears and recreates the export folder, then
' walks each vault's descendants by mutating one shared criteria object and publishes a progress
' event per image. GetExportMax runs the same walk to count those images.
Imports DocuProCommon
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports SoldaZa.DAL
Imports System.IO
Imports Ionic.Zip
Imports DocuProCommon.Arguments
Imports System.ServiceModel
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Extensions

Public Class BookVaultProcessor
    ''' <summary>
    ''' Folder name placed between the resource path and an image's relative path, both when
    ''' deleting an image file and when reading images for export.
    ''' </summary>
    Private Const IMAGE_DIRECTORY As String = "Images"
    Private _bookVaultDal As Lazy(Of BookVaultDal)
    Private _optionsDal As Lazy(Of OptionsDal)
    ''' <summary>
    ''' Stays Nothing with the parameterless constructor. The DAL loaders then use the DALs' default
    ''' constructors, as they also do for an empty or whitespace string.
    ''' </summary>
    Private ReadOnly _connectionString As String

#Region "Constructors"

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Public Sub New()
        _InitializeDals()
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
        _InitializeDals()
    End Sub

#End Region

#Region "Public Methods"

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function GetParentId(bookVaultId As Integer) As Integer?
        Return _bookVaultDal.Value.GetParentId(bookVaultId)
    End Function

    ''' <summary>
    ''' An ID of 0 marks a vault not yet stored and goes to AddBookVault. Any other value, including
    ''' a negative one, goes to UpdateBookVault; image saves below follow the same rule.
    ''' </summary>
    Public Sub SaveVault(ByRef vaultEntity As BookVaultEntity)

        If vaultEntity.BookVaultID = 0 Then
            _bookVaultDal.Value.AddBookVault(vaultEntity)
        Else
            _bookVaultDal.Value.UpdateBookVault(vaultEntity)
        End If

    End Sub

    Public Sub SaveImage(ByRef imageEntity As BookVaultImageEntity)
        If imageEntity.BookVaultImagesID = 0 Then
            _bookVaultDal.Value.AddBookVaultImage(imageEntity)
        Else
            _bookVaultDal.Value.UpdateBookVaultImage(imageEntity)
        End If
    End Sub

    Public Sub DeleteListingImages(criteria As BookVaultCriteria, resourcePath As String)
        ' Each image returned for the criteria goes through DeleteImage on its own, so each
        ' image's record and file are removed together.
        Dim images As List(Of BookVaultImageEntity) = _bookVaultDal.Value.GetImagesByParent(criteria)

        For Each img As BookVaultImageEntity In images
            DeleteImage(img, resourcePath)
        Next
    End Sub

    Public Sub DeleteImage(ByRef imageEntity As BookVaultImageEntity,
                           resourcePath As String)

        ' The record is deleted before the file, so if File.Delete throws, for example on a locked
        ' file, the record is already gone. A file that does not exist raises no error.
        _bookVaultDal.Value.DeleteImage(imageEntity)

        ' Example: resourcePath C:\Res, RelativePath A\B and FileName x.tif give
        ' C:\Res\Images\A\B\x.tif.
        Dim filePath As String = Path.Combine(resourcePath, IMAGE_DIRECTORY, imageEntity.RelativePath, imageEntity.FileName)
        File.Delete(filePath)

    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function GetVaultCount() As Integer
        Return _bookVaultDal.Value.GetVaultCount()
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.RemoteServiceCalls)>
    Public Sub ExportBookVault(args As ExportBookVaultArgs)

        ' With BookVaultId set, only that vault is loaded; without it, all top-level vaults are
        ' loaded. The restricted and inactive flags carry into every later query.
        Dim criteria As New BookVaultCriteria()

        criteria.IncludeRestricted = args.IncludeRestricted
        criteria.IncludeInactive = args.IncludeInactive

        If args.BookVaultId.HasValue Then
            criteria.BookVaultID = args.BookVaultId.Value
        Else
            criteria.OnlyTopLevelItems = True
        End If

        Dim bookVaultEntities As List(Of BookVaultEntity)
        bookVaultEntities = _bookVaultDal.Value.GetBookVaultEntities(criteria)

        Dim highLevelParentPath As String

        ' An exported subtree keeps its ancestors as folders. The first entity's parent chain
        ' becomes a prefix path, and that same prefix is reused for every vault in the list. With
        ' no entities or no parent, the prefix is empty.
        If Not bookVaultEntities.Any OrElse Not bookVaultEntities(0).ParentID.HasValue OrElse Not bookVaultEntities(0).ParentID.HasValue Then
            highLevelParentPath = String.Empty
        Else
            highLevelParentPath = _GetBookVaultParentPath(bookVaultEntities(0).ParentID.Value)
        End If

        Dim parentPath As String = highLevelParentPath

        ' Exports always land in a book_vault subfolder. args.ExportPath is overwritten with that
        ' path, and the zip step below relies on it.
        args.ExportPath = Path.Combine(args.ExportPath, "book_vault")
        ' A previous export is cleared first. CreateDirectory then recreates the folder whether or
        ' not the clearing removed it.
        If Directory.Exists(args.ExportPath) Then
            Dim dir As New DirectoryInfo(args.ExportPath)
            _TraverseDirectory(dir)
        End If
        Directory.CreateDirectory(args.ExportPath)

        Dim diTraverse As New DirectoryInfo(args.ExportPath)

        ' The criteria object is reused for the walk. The top-level flag is turned off so child
        ' queries are not limited to roots, and ParentIdFilter is set per vault. Any BookVaultID
        ' from a single-vault export is still present for the recursion to save and clear.
        criteria.OnlyTopLevelItems = False
        For Each vault As BookVaultEntity In bookVaultEntities
            criteria.ParentIdFilter = vault.BookVaultID

            Dim childVaults As List(Of BookVaultEntity)
            childVaults = _bookVaultDal.Value.GetBookVaultEntities(New BookVaultCriteria With {
                .ParentIdFilter = criteria.ParentIdFilter,
                .IncludeInactive = criteria.IncludeInactive,
                .IncludeRestricted = criteria.IncludeRestricted
            })

            Dim topDirectory As String
            ' Both branches end with the vault's folder existing below the ancestor prefix, named
            ' after the vault with invalid Windows characters replaced by underscores.
            If childVaults.Any() Then
                topDirectory = Path.Combine(args.ExportPath, parentPath, vault.Name.ReplaceInvalidWindowsCharacters("_"))
                Directory.CreateDirectory(topDirectory)
            Else
                topDirectory = Path.Combine(args.ExportPath, parentPath, vault.Name.ReplaceInvalidWindowsCharacters("_"))
                If Not Directory.Exists(topDirectory) Then
                    Directory.CreateDirectory(topDirectory)
                End If
            End If

            _RecurseBookVaultEntitiesForExport(criteria, topDirectory)
        Next

        If args.CreateZip Then
            Using zipFile As New ZipFile
                ' The archive name carries only the current date, so two exports on the same day
                ' produce the same name.
                Dim zipFileName As String = String.Format("BookVaultExport_{0}.zip",
                                                          Now.ToString("yyyyMMdd"))

                ' The names of .zip files already at the top of the export folder are collected
                ' here and passed to RemoveEntries after the folder is added.
                Dim exportFiles As List(Of String) = diTraverse.GetFiles().Where(Function(fileInfo) fileInfo.Extension.Equals(".zip", StringComparison.OrdinalIgnoreCase)).Select(Function(fileInfo) fileInfo.Name).ToList()

                ' Entries go under a book_vault folder inside the archive, and the archive itself
                ' is saved into the export folder.
                zipFile.AddDirectory(args.ExportPath, "book_vault")
                zipFile.RemoveEntries(exportFiles)
                zipFile.Save(Path.Combine(args.ExportPath, zipFileName))

                ' After saving, each subfolder has its .tif files deleted and is then deleted
                ' recursively. Top-level .tif files are removed too, which leaves the archive and
                ' any non-tif top-level files.
                For Each directory As DirectoryInfo In diTraverse.GetDirectories()
                    Dim files As FileInfo() = directory.GetFiles("*.tif*")

                    For Each fileInfo As FileInfo In files
                        fileInfo.Delete()
                    Next

                    directory.Delete(True)
                Next

                For Each fileInfo As FileInfo In diTraverse.GetFiles("*.tif*")
                    fileInfo.Delete()
                Next
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Runs the same selection and walk as ExportBookVault without touching disk. For the same
    ''' data, the total therefore equals the number of progress events an export publishes.
    ''' </summary>
    Public Function GetExportMax(args As ExportBookVaultArgs) As Integer
        Dim count As Integer
        Dim criteria As New BookVaultCriteria()

        criteria.IncludeRestricted = args.IncludeRestricted
        criteria.IncludeInactive = args.IncludeInactive

        If args.BookVaultId.HasValue Then
            criteria.BookVaultID = args.BookVaultId.Value
        Else
            criteria.OnlyTopLevelItems = True
        End If

        Dim bookVaultEntities As List(Of BookVaultEntity)
        bookVaultEntities = _bookVaultDal.Value.GetBookVaultEntities(criteria)

        criteria.OnlyTopLevelItems = False
        For Each vault As BookVaultEntity In bookVaultEntities
            criteria.ParentIdFilter = vault.BookVaultID
            count += _RecurseBookVaultEntitiesForExportMaxCount(criteria)
        Next

        Return count
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function GetImagesCount() As Integer
        Return _bookVaultDal.Value.GetImagesCount()
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function HasActiveChildren(bookVaultId As Integer) As Boolean
        Return _bookVaultDal.Value.HasActiveChildren(bookVaultId)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function IsNameUsed(parentID As Integer?, bookVaultID As Integer, nameToCheck As String) As Boolean
        Return _bookVaultDal.Value.IsNameUsed(parentID, bookVaultID, nameToCheck)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Sub TruncateTables()
        _bookVaultDal.Value.TruncateTables()
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Sub UpdateRemovedFlag(bookVaultID As Integer, removed As Boolean)
        _bookVaultDal.Value.UpdateRemovedFlag(bookVaultID, removed)
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Sub UpdateRestrictedFlag(bookVaultId As Integer, isPrivate As Boolean)
        _bookVaultDal.Value.UpdateRestrictedFlag(bookVaultId, isPrivate)
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Sub UpdateBookVaultItemName(bookVaultID As Integer, name As String)
        _bookVaultDal.Value.UpdateBookVaultItemName(bookVaultID, name)
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Climbs the ParentID chain from the given vault and prepends each sanitized name, so the
    ''' result reads root first. Example: id 7 named Deeds, whose parent Archive has no parent,
    ''' gives Archive\Deeds. The walk stops at a missing entity or at a vault with no parent.
    ''' </summary>
    Private Function _GetBookVaultParentPath(parentId As Integer) As String
        Dim parentPath As String = String.Empty

        Dim parent As BookVaultEntity
        Dim nextParentId As Integer? = parentId

        Do While nextParentId.HasValue
            parent = _bookVaultDal.Value.GetBookVaultEntity(nextParentId.Value)
            If parent Is Nothing Then
                Exit Do
            End If
            nextParentId = parent.ParentID
            parentPath = Path.Combine(parent.Name.ReplaceInvalidWindowsCharacters("_"), parentPath)
        Loop

        Return parentPath

    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Private Sub _InitializeDals()
        _bookVaultDal = New Lazy(Of BookVaultDal)(Function() _LoadBookVaultDal())
        _optionsDal = New Lazy(Of OptionsDal)(Function() _LoadOptionsDal())
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Private Function _LoadBookVaultDal() As BookVaultDal

        Dim dal As BookVaultDal

        ' A connection string that is Nothing, empty or whitespace selects the DAL's parameterless
        ' constructor.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            dal = New BookVaultDal()
        Else
            dal = New BookVaultDal(_connectionString)
        End If

        Return dal

    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Private Function _LoadOptionsDal() As OptionsDal
        Dim dal As OptionsDal

        If String.IsNullOrWhiteSpace(_connectionString) Then
            dal = New OptionsDal
        Else
            dal = New OptionsDal(_connectionString)
        End If

        Return dal
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.RemoteServiceCalls)>
    Private Sub _RecurseBookVaultEntitiesForExport(criteria As BookVaultCriteria,
                              basePath As String)

        Dim dir As String

        Dim parentId As Integer = criteria.ParentIdFilter.Value
        Dim bookVaultId As Integer? = criteria.BookVaultID


        Dim resourcePath As String = _optionsDal.Value.GetOptionValue(New OptionCriteria("resource_path"))
        Dim imagePath As String = Path.Combine(resourcePath, IMAGE_DIRECTORY)

        ' BookVaultID is saved in bookVaultId first, then cleared, so this query lists children by
        ' ParentIdFilter alone. The recursive calls receive this same criteria object, so the
        ' saved parentId is put back before this level's images are looked up.
        criteria.BookVaultID = Nothing
        Dim bookVaultEntities = _bookVaultDal.Value.GetBookVaultEntities(criteria)

        For Each item In bookVaultEntities

            Dim childVaults = _bookVaultDal.Value.GetBookVaultEntities(New BookVaultCriteria With {
                .ParentIdFilter = item.BookVaultID,
                .IncludeInactive = criteria.IncludeInactive,
                .IncludeRestricted = criteria.IncludeRestricted
            })

            If childVaults.Any() Then
                dir = Path.Combine(basePath, item.Name.ReplaceInvalidWindowsCharacters("_"))
                Directory.CreateDirectory(dir)

                criteria.ParentIdFilter = item.BookVaultID
                _RecurseBookVaultEntitiesForExport(criteria, dir)

            End If

        Next

        criteria.ParentIdFilter = parentId
        Dim images = _bookVaultDal.Value.GetImagesByParent(criteria)

        ' BookVaultID is cleared before any recursion, so this fallback can run only in the
        ' outermost call of a single-vault export, when no images come back by parent.
        If images.Count = 0 AndAlso bookVaultId.HasValue Then
            images = _bookVaultDal.Value.GetImagesByBookVault(bookVaultId.Value)
        End If

        For Each img In images

            Dim imageFilePath As String = Path.Combine(imagePath, img.RelativePath, img.FileName)
            Dim bookVaultName As String = _bookVaultDal.Value.GetBookVaultName(img.BookVaultID.Value)
            Dim fileInfo As New FileInfo(imageFilePath)
            ' Each copy is named after its image's vault plus the source extension. For example,
            ' vault Deed 12 with source x.tif becomes Deed 12.tif in basePath. File.Copy is called
            ' without overwrite, so an existing target raises an IOException.
            Dim newImgName As String = Path.Combine(basePath, String.Format("{0}{1}", bookVaultName.ReplaceInvalidWindowsCharacters("_"), fileInfo.Extension))

            If Not Directory.Exists(basePath) Then
                Directory.CreateDirectory(basePath)
            End If

            If File.Exists(imageFilePath) Then
                File.Copy(imageFilePath, newImgName)
            End If

            ' Published once per image, whether or not the source file existed and was copied.
            DocuProEventAggregator.GetEvent(Of Events.BookVaultExportProgressChanged).Publish(0)
        Next

    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.RemoteServiceCalls)>
    Private Sub _TraverseDirectory(di As DirectoryInfo)
        Dim subFolders As DirectoryInfo() = di.GetDirectories()

        For Each subFolder As DirectoryInfo In subFolders
            _TraverseDirectory(subFolder)
        Next

        CleanAllFilesInDirectory(di)

        If di.GetFiles().Count = 0 Then
            Try
                di.Delete(True)
            Catch ex As Exception

            End Try
        End If
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Private Sub CleanAllFilesInDirectory(DirectoryToClean As DirectoryInfo)

        For Each fi As FileInfo In DirectoryToClean.GetFiles()
            ' Delete throws UnauthorizedAccessException on a read-only file, so the flag is
            ' cleared first.
            fi.IsReadOnly = False
            fi.Delete()


            ' The 50 ms pause per file adds up: 200 files take at least 10 seconds.
            System.Threading.Thread.Sleep(50)

        Next

    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.RemoteServiceCalls)>
    Private Function _RecurseBookVaultEntitiesForExportMaxCount(criteria As BookVaultCriteria) As Integer
        Dim count As Integer
        Dim parentId As Integer = criteria.ParentIdFilter.Value
        Dim bookVaultId As Integer? = criteria.BookVaultID
        Dim resourcePath As String = _optionsDal.Value.GetOptionValue(New OptionCriteria("resource_path"))
        criteria.BookVaultID = Nothing

        Dim bookVaultEntities = _bookVaultDal.Value.GetBookVaultEntities(criteria)

        For Each item In bookVaultEntities
            Dim childVaults = _bookVaultDal.Value.GetBookVaultEntities(New BookVaultCriteria With {
                .ParentIdFilter = item.BookVaultID,
                .IncludeInactive = criteria.IncludeInactive,
                .IncludeRestricted = criteria.IncludeRestricted
            })

            If childVaults.Any() Then
                criteria.ParentIdFilter = item.BookVaultID
                count += _RecurseBookVaultEntitiesForExportMaxCount(criteria)
            End If
        Next

        criteria.ParentIdFilter = parentId
        Dim images = _bookVaultDal.Value.GetImagesByParent(criteria)

        If images.Count = 0 AndAlso bookVaultId.HasValue Then
            images = _bookVaultDal.Value.GetImagesByBookVault(bookVaultId.Value)
        End If

        count += images.Count

        Return count
    End Function

#End Region

End Class
