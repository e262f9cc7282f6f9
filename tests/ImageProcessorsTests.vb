Imports System.IO
Imports System.Text
Imports Atalasoft.Imaging.Codec
Imports BitMiracle.LibTiff.Classic
Imports DocuProCommon.Arguments
Imports DocuProCommon.Core
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Events
Imports Ionic.Zip
Imports Processors
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The image and export processors (book vault, grantor/grantee export, historical index, image records and the
''' imaging jobs), each job through its processor on in-memory stores of this class's own, with tiny image files
''' made in a temporary folder.
''' </summary>
Public Class ImageProcessorsTests

    ''' <summary>
    ''' These are two separate in-process stores. The XML test uses the second one alone, so its
    ''' export sees only its own listings and none written by the other tests.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=ImageProcessorsTests"
    Private Const XmlConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=ImageProcessorsTestsXml"

    ''' <summary>
    ''' The shared constructor creates both stores once, before any test of the class runs. Every
    ''' test then shares the first store's rows, which is why counts are checked as differences and
    ''' not as totals.
    ''' </summary>
    Shared Sub New()
        TestStore.Create(New DocuProDataContext(ConnectionString), New DocuProDataContext(XmlConnectionString))
    End Sub

#Region "Helpers"

    ''' <summary>
    ''' Rows go straight into the main store without passing through a processor. Tests read each
    ''' row's id right after adding it, so the add must fill in generated keys.
    ''' </summary>
    Private Shared Sub _Add(ParamArray rows() As Object)
        TestStore.Add(ConnectionString, rows)
    End Sub

    Private Shared Function _NewFolder() As String
        ' A new GUID-named folder on each call keeps tests' files apart. The "N" format gives 32
        ' hex digits without dashes.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ImageProcessorsTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' The resource folder (option resource_path) of this store, made once.
    ''' </summary>
    Private Shared ReadOnly _resourcePath As New Lazy(Of String)(
        Function()
            ' The body runs only on the first read of Value. The option row is therefore added
            ' once, however many tests ask for the resource folder.
            Dim folder As String = _NewFolder()
            _Add(New OptionEntity With {.OptionKey = "resource_path", .OptionValue = folder})
            Return folder
        End Function)

    ''' <summary>
    ''' Writes an 8-bit grey TIFF of the pages' pixels (each row of a page a string, "#" black), with an XMP packet
    ''' (tag 700) on each page when given.
    ''' </summary>
    Private Shared Sub _WriteTiff(fileName As String, compression As Compression, dpi As Integer, pages As String()(), Optional xmp As String = Nothing)
        ' Callers pass paths under folders that don't exist yet, such as in\sub, so the parent is
        ' created first.
        Directory.CreateDirectory(Path.GetDirectoryName(fileName))
        ' Each page becomes its own TIFF directory, so every tag must be set again inside the
        ' loop. All rows must be as long as the first row.
        Using tiff As Tiff = Tiff.Open(fileName, "w")
            For Each rows In pages
                tiff.SetField(TiffTag.IMAGEWIDTH, rows(0).Length)
                tiff.SetField(TiffTag.IMAGELENGTH, rows.Length)
                tiff.SetField(TiffTag.BITSPERSAMPLE, 8)
                tiff.SetField(TiffTag.SAMPLESPERPIXEL, 1)
                tiff.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISBLACK)
                tiff.SetField(TiffTag.COMPRESSION, compression)
                ' One strip holds the whole page, so scanline y can be written directly.
                tiff.SetField(TiffTag.ROWSPERSTRIP, rows.Length)
                tiff.SetField(TiffTag.XRESOLUTION, dpi)
                tiff.SetField(TiffTag.YRESOLUTION, dpi)
                tiff.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH)
                If xmp IsNot Nothing Then
                    Dim packet As Byte() = Encoding.UTF8.GetBytes(xmp)
                    ' The XMLPACKET field takes the byte count followed by the bytes. The same
                    ' packet is attached to every page.
                    tiff.SetField(TiffTag.XMLPACKET, packet.Length, packet)
                End If
                ' With MINISBLACK, 0 is black and 255 is white. For example, the row "##......"
                ' becomes 0,0 followed by six 255s.
                For y As Integer = 0 To rows.Length - 1
                    tiff.WriteScanline(rows(y).Select(Function(c) If(c = "#"c, CByte(0), CByte(255))).ToArray(), y)
                Next
                ' This closes the current page, so the next iteration starts a new directory.
                tiff.WriteDirectory()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Whether the pixel of the file's first page is black.
    ''' </summary>
    Private Shared Function _IsBlack(fileName As String, x As Integer, y As Integer) As Boolean
        ' The file is opened at its first directory, so only page one is inspected.
        Using tiff As Tiff = Tiff.Open(fileName, "r")
            Dim width As Integer = tiff.GetField(TiffTag.IMAGEWIDTH)(0).ToInt()
            Dim height As Integer = tiff.GetField(TiffTag.IMAGELENGTH)(0).ToInt()
            Dim raster(width * height - 1) As Integer
            ' TOPLEFT orientation makes raster index y*width+x match the row strings passed to
            ' _WriteTiff.
            tiff.ReadRGBAImageOriented(width, height, raster, Orientation.TOPLEFT)
            ' LibTiff packs the red sample in the low byte, and for grey pixels red equals grey.
            ' Below 128 counts as black, so "##......" at (1,0) is black.
            Return (raster(y * width + x) And &HFF) < 128
        End Using
    End Function

    Private Shared Function _Compression(fileName As String) As Integer
        ' Tag 259 is the TIFF Compression tag on frame 0. The tests expect 5 for LZW and 4 for
        ' CCITT Group 4.
        Return Convert.ToInt32(TiffDecoder.GetTiffTag(259, fileName, 0).Data)
    End Function

    ''' <summary>
    ''' The event aggregator is shared, so callers must unsubscribe the returned delegate instance
    ''' when done. Otherwise the list keeps counting events published by later tests.
    ''' </summary>
    Private Shared Function _Subscribe(Of TEvent As {Microsoft.Practices.Prism.Events.CompositePresentationEvent(Of Integer), New})(counter As List(Of Integer)) As Action(Of Integer)
        Dim onEvent As Action(Of Integer) = AddressOf counter.Add
        ' A plain Prism Subscribe holds the action weakly, so the caller's local copy of the
        ' returned delegate also keeps it alive while events are counted.
        DocuProCommonModule.DocuProEventAggregator.GetEvent(Of TEvent)().Subscribe(onEvent)
        Return onEvent
    End Function

#End Region

#Region "Book vault"

    <Fact>
    Public Sub BookVaultMaintenanceSavesRenamesAndDeletesImagesWithTheirFiles()
        ' The shelf is saved first because the book needs its generated BookVaultID as ParentID.
        Dim processor As New BookVaultProcessor(ConnectionString)
        Dim shelf As New BookVaultEntity With {.Name = "Shelf 1", .Active = True, .Restricted = False}
        processor.SaveVault(shelf)
        Dim book As New BookVaultEntity With {.Name = "Book 1", .ParentID = shelf.BookVaultID, .Active = True, .Restricted = False}
        processor.SaveVault(book)
        Assert.NotEqual(0, book.BookVaultID)
        book.Name = "Book One"
        ' Saving the same entity again, now that it has an id, renames the existing row instead of
        ' adding one.
        processor.SaveVault(book)
        Dim page As New BookVaultImageEntity With {.BookVaultID = book.BookVaultID, .PageNumber = 1, .RelativePath = "shelf1", .FileName = "one.tif"}
        ' The second SaveImage on the same entity changes its file name in place. The book
        ' therefore keeps a single image row, which the delete below checks by a drop of exactly
        ' one.
        processor.SaveImage(page)
        page.FileName = "book1.tif"
        processor.SaveImage(page)
        ' An image lives at resource path\Images\RelativePath\FileName; the delete below must
        ' remove that file.
        Dim imageFile As String = Path.Combine(_resourcePath.Value, "Images", "shelf1", "book1.tif")
        Directory.CreateDirectory(Path.GetDirectoryName(imageFile))
        File.WriteAllText(imageFile, "page")

        Assert.Equal(shelf.BookVaultID, processor.GetParentId(book.BookVaultID))
        Assert.True(processor.HasActiveChildren(shelf.BookVaultID))
        Assert.True(processor.IsNameUsed(shelf.BookVaultID, 0, "Book One"))
        processor.UpdateBookVaultItemName(book.BookVaultID, "Book 1A")
        Assert.True(processor.IsNameUsed(shelf.BookVaultID, 0, "Book 1A"))
        ' The count is taken just before the delete, because the shared store also holds other
        ' tests' images.
        Dim images As Integer = processor.GetImagesCount()

        ' Filtering by the shelf reaches the book beneath it, so its one image row and its file
        ' both go.
        processor.DeleteListingImages(New DocuProCommon.Criteria.BookVaultCriteria With {.ParentIdFilter = shelf.BookVaultID}, _resourcePath.Value)
        Assert.Equal(images - 1, processor.GetImagesCount())
        Assert.False(File.Exists(imageFile))
    End Sub

    ''' <summary>
    ''' The vault's ancestor chain ends at a missing parent; each level's images are copied once, into their own
    ''' folder, with one progress event an image, as many as GetExportMax counts.
    ''' </summary>
    <Fact>
    Public Sub BookVaultExportCopiesEachLevelsImagesOnceWithProgress()
        Dim processor As New BookVaultProcessor(ConnectionString)
        ' ParentID 424242 matches no saved vault, so the ancestor walk stops at Deeds:1900. Its
        ' colon checks that folder names are cleaned.
        Dim deeds As New BookVaultEntity With {.Name = "Deeds:1900", .ParentID = 424242, .Active = True, .Restricted = False}
        processor.SaveVault(deeds)
        Dim book As New BookVaultEntity With {.Name = "Book 7", .ParentID = deeds.BookVaultID, .Active = True, .Restricted = False}
        processor.SaveVault(book)
        Dim volume As New BookVaultEntity With {.Name = "Volume A", .ParentID = book.BookVaultID, .Active = True, .Restricted = False}
        processor.SaveVault(volume)
        Dim pages As New List(Of BookVaultEntity)
        ' Two pages hang under the volume and one hangs directly under the book. This puts images
        ' on two levels below the exported book.
        For Each entry In {New With {.Name = "Page A1", .Parent = volume}, New With {.Name = "Page A2", .Parent = volume}, New With {.Name = "Page B:2", .Parent = book}}
            Dim vault As New BookVaultEntity With {.Name = entry.Name, .ParentID = entry.Parent.BookVaultID, .Active = True, .Restricted = False}
            processor.SaveVault(vault)
            pages.Add(vault)
            ' Files on disk are named without spaces, yet the export names each copy after its
            ' vault ("Page A1.tif").
            Dim fileName As String = entry.Name.Replace(" ", "") & ".tif"
            processor.SaveImage(New BookVaultImageEntity With {.BookVaultID = vault.BookVaultID, .PageNumber = 1, .RelativePath = "b7", .FileName = fileName})
            Directory.CreateDirectory(Path.Combine(_resourcePath.Value, "Images", "b7"))
            File.WriteAllText(Path.Combine(_resourcePath.Value, "Images", "b7", fileName), entry.Name)
        Next
        Dim exportFolder As String = _NewFolder()
        Dim args As New ExportBookVaultArgs With {.BookVaultId = book.BookVaultID, .ExportPath = exportFolder}
        Dim progress As New List(Of Integer)
        Dim onProgress = _Subscribe(Of BookVaultExportProgressChanged)(progress)

        ' The export runs on a task with a 60-second wait, so a hang fails the test instead of
        ' blocking the run.
        Dim export = Threading.Tasks.Task.Run(Sub() processor.ExportBookVault(args))
        Assert.True(export.Wait(60000), "The export did not end.")
        DocuProCommonModule.DocuProEventAggregator.GetEvent(Of BookVaultExportProgressChanged)().Unsubscribe(onProgress)

        ' The exported book sits under book_vault and its ancestor's cleaned name, "Deeds:1900"
        ' becoming "Deeds_1900".
        Dim bookFolder As String = Path.Combine(exportFolder, "book_vault", "Deeds_1900", "Book 7")
        ' Page B:2 is a direct child, so its image lands in the book folder and its colon becomes
        ' an underscore.
        Assert.Equal("Page B:2", File.ReadAllText(Path.Combine(bookFolder, "Page B_2.tif")))
        Assert.Equal("Page A2", File.ReadAllText(Path.Combine(bookFolder, "Volume A", "Page A2.tif")))
        ' Exactly three files across the whole tree show that each image is copied once, not again
        ' for every ancestor that recursion passes.
        Assert.Equal({"Page A1.tif", "Page A2.tif", "Page B_2.tif"}, Directory.GetFiles(bookFolder, "*", SearchOption.AllDirectories).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        ' One progress event per copied image: three images give three events, matching
        ' GetExportMax.
        Assert.Equal(3, progress.Count)
        Assert.Equal(3, processor.GetExportMax(New ExportBookVaultArgs With {.BookVaultId = book.BookVaultID}))

        ' A vault without children, exported alone, gets its folder under its ancestors', all named safely.
        Assert.True(Threading.Tasks.Task.Run(Sub() processor.ExportBookVault(New ExportBookVaultArgs With {.BookVaultId = pages(2).BookVaultID, .ExportPath = exportFolder})).Wait(60000))
        ' Exported alone, the childless page gets its own "Page B_2" folder inside the book
        ' folder, and its image goes there.
        Assert.Equal("Page B:2", File.ReadAllText(Path.Combine(bookFolder, "Page B_2", "Page B_2.tif")))
    End Sub

#End Region

#Region "Grantor/grantee export"

    <Fact>
    Public Sub GrantorGranteeExportGivesARowAPartySortedByDocumentNumber()
        ' GG-0 shares the instrument but is left out of the requested ids, so its party DEE must
        ' not appear.
        Dim instrument As New InstrumentEntity With {.Name = "GG Deed"}
        Dim later As New DocumentEntity With {.DocumentNumber = "GG-2", .DateRecorded = #2026-03-02#, .ReturnToSelectionName = ""}
        Dim earlier As New DocumentEntity With {.DocumentNumber = "GG-1", .DateRecorded = #2026-03-01#, .ReturnToSelectionName = ""}
        Dim other As New DocumentEntity With {.DocumentNumber = "GG-0", .DateRecorded = #2026-03-01#, .ReturnToSelectionName = ""}
        _Add(instrument, later, earlier, other)
        _Add(New DocumentInstrumentEntity With {.DocumentId = later.DocumentId, .InstrumentId = instrument.InstrumentId, .IsPrimary = True},
             New DocumentInstrumentEntity With {.DocumentId = earlier.DocumentId, .InstrumentId = instrument.InstrumentId, .IsPrimary = True},
             New DocumentInstrumentEntity With {.DocumentId = other.DocumentId, .InstrumentId = instrument.InstrumentId, .IsPrimary = True},
             New PartyEntity With {.DocumentId = later.DocumentId, .PartyName = "ANN", .PartyType = 1, .SortOrder = 1},
             New PartyEntity With {.DocumentId = later.DocumentId, .PartyName = "BOB", .PartyType = 2, .SortOrder = 1},
             New PartyEntity With {.DocumentId = earlier.DocumentId, .PartyName = "CY", .PartyType = 2, .SortOrder = 1},
             New PartyEntity With {.DocumentId = other.DocumentId, .PartyName = "DEE", .PartyType = 1, .SortOrder = 1})

        ' The ids are passed later-first, so the expected order comes from sorting, not from the
        ' input.
        Dim rows = New ExportProcessor(ConnectionString).GetDataForGrantorGranteeCSVExport(New List(Of Integer) From {later.DocumentId, earlier.DocumentId})

        ' Each party is one row, ordered by document number. PartyType 1 reads as "Grantor" and 2
        ' as "Grantee", and the instrument name is joined through DocumentInstrumentEntity.
        Assert.Equal({"GG-1|CY|Grantee|GG Deed", "GG-2|ANN|Grantor|GG Deed", "GG-2|BOB|Grantee|GG Deed"},
                     rows.Select(Function(r) $"{r.DocumentNumber}|{r.PartyName}|{r.PartyType}|{r.InstrumentName}"))
        ' The last row belongs to GG-2, so its RecordDateTime carries GG-2's DateRecorded.
        Assert.Equal(#2026-03-02#, rows.Last().RecordDateTime.Value)
    End Sub

#End Region

#Region "Historical index"

    <Fact>
    Public Sub HistoricalIndexMaintenanceNumbersFileNamesAndDeletesImagesWithTheirFiles()
        Dim processor As New HistoricalIndexProcessor(ConnectionString)
        Dim listing As New HistoricalIndexListingEntity With {.Name = "Mortgages 1890"}
        processor.SaveListing(listing)
        listing.Name = "Mortgages 1891"
        ' The second save updates the listing, so IsNameUsed below must find only the new name.
        processor.SaveListing(listing)
        Dim folder As String = Path.Combine(_resourcePath.Value, "Images", "m1891")
        Directory.CreateDirectory(folder)
        Dim images As New List(Of HistoricalIndexImageEntity)
        ' Images are saved with page 2 first. FixFileNames therefore has to order by PageNumber,
        ' not by insertion or file name.
        For Each entry In {New With {.File = "scan-b.tif", .Page = 2}, New With {.File = "scan-a.tif", .Page = 1}}
            File.WriteAllText(Path.Combine(folder, entry.File), entry.File)
            Dim image As New HistoricalIndexImageEntity With {.HistoricalIndexListingId = listing.HistoricalIndexListingId, .PageNumber = entry.Page, .RelativePath = "m1891", .FileName = entry.File}
            processor.SaveImage(image)
            images.Add(image)
        Next
        Assert.True(processor.IsNameUsed(Nothing, 0, "Mortgages 1891"))

        ' Files are renamed to "{listing id}-{page as four digits}.tif". Reading the contents
        ' shows scan-a went to 0001 and scan-b to 0002.
        processor.FixFileNames(listing.HistoricalIndexListingId, _resourcePath.Value)
        Dim id As Integer = listing.HistoricalIndexListingId
        Assert.Equal("scan-a.tif", File.ReadAllText(Path.Combine(folder, $"{id}-0001.tif")))
        Assert.Equal("scan-b.tif", File.ReadAllText(Path.Combine(folder, $"{id}-0002.tif")))
        ' Two files remain, so the old names are moved and not copied.
        Assert.Equal(2, Directory.GetFiles(folder).Length)

        Dim count As Integer = processor.GetImagesCount()
        ' The in-memory entity still holds scan-b.tif. DeleteImage removes the file named by the
        ' entity, so the name is set to the renamed file first.
        images(0).FileName = $"{id}-0002.tif"
        processor.DeleteImage(images(0), _resourcePath.Value)
        Assert.Equal(count - 1, processor.GetImagesCount())
        Assert.Equal({$"{id}-0001.tif"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)))
        ' Deleting the listing's images takes the remaining image and its file, leaving the folder
        ' empty.
        processor.DeleteListingImages(id, _resourcePath.Value)
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

    ''' <summary>
    ''' Pages are named after the last folder of their relative path, with or without a trailing backslash; one
    ''' progress event an exported image, as many as GetExportMax counts; the zip holds the tree; folder names are
    ''' cleaned alike in a full export and in a listing's own.
    ''' </summary>
    <Fact>
    Public Sub HistoricalIndexExportNamesPagesAfterTheirFolderZipsThemAndReportsProgressPerImage()
        Dim processor As New HistoricalIndexProcessor(ConnectionString)
        Dim top As New HistoricalIndexListingEntity With {.Name = "Plats:1900"}
        processor.SaveListing(top)
        ' "Misc/Old" and "Plats:1900" hold characters that the export replaces with underscores.
        Dim child As New HistoricalIndexListingEntity With {.Name = "Misc/Old", .ParentId = top.HistoricalIndexListingId}
        processor.SaveListing(child)
        ' The first path ends in a backslash and the others don't. The page name must still take
        ' the last folder, such as 1901.
        Dim relativePaths As String() = {"Plats\1901\", "Plats\1902", "1903"}
        For page As Integer = 1 To relativePaths.Length
            Dim folder As String = Path.Combine(_resourcePath.Value, "Images", relativePaths(page - 1))
            Directory.CreateDirectory(folder)
            File.WriteAllText(Path.Combine(folder, $"p{page}.tif"), $"page {page}")
            ' Page 1 belongs to the top listing; pages 2 and 3 belong to the child.
            processor.SaveImage(New HistoricalIndexImageEntity With {.HistoricalIndexListingId = If(page = 1, top, child).HistoricalIndexListingId, .PageNumber = page, .RelativePath = relativePaths(page - 1), .FileName = $"p{page}.tif"})
        Next
        Dim exportFolder As String = _NewFolder()
        Dim progress As New List(Of Integer)
        Dim onProgress = _Subscribe(Of HistoricalIndexExportProgressChanged)(progress)

        ' With CreateZip, the Historical_Index folder ends up holding only the zip file and no
        ' folders.
        processor.ExportHistoricalIndex(New ExportHistoricalIndexArgs With {.HistoricalIndexId = top.HistoricalIndexListingId, .ExportPath = exportFolder, .CreateZip = True})
        DocuProCommonModule.DocuProEventAggregator.GetEvent(Of HistoricalIndexExportProgressChanged)().Unsubscribe(onProgress)

        Dim root As String = Path.Combine(exportFolder, "Historical_Index")
        Assert.Empty(Directory.GetDirectories(root))
        Dim zipName As String = Directory.GetFiles(root).Single()
        Using zip As ZipFile = ZipFile.Read(zipName)
            ' Entry names follow "{last folder}-{listing name}-{page as four digits}.tif" inside
            ' the cleaned listing tree. For example, page 2 of Misc/Old under Plats\1902 becomes
            ' Misc_Old/1902-Misc_Old-0002.tif.
            Assert.Equal({"Historical_Index/Plats_1900/1901-Plats_1900-0001.tif", "Historical_Index/Plats_1900/Misc_Old/1902-Misc_Old-0002.tif", "Historical_Index/Plats_1900/Misc_Old/1903-Misc_Old-0003.tif"},
                         zip.Entries.Where(Function(e) Not e.IsDirectory).Select(Function(e) e.FileName).OrderBy(Function(n) n))
        End Using
        ' Three images exported give three progress events, equal to GetExportMax for the top
        ' listing.
        Assert.Equal(3, progress.Count)
        Assert.Equal(3, processor.GetExportMax(New ExportHistoricalIndexArgs With {.HistoricalIndexId = top.HistoricalIndexListingId}))
        ' Exporting only the child, without a zip, still nests it under its cleaned ancestor
        ' folder.
        processor.ExportHistoricalIndex(New ExportHistoricalIndexArgs With {.HistoricalIndexId = child.HistoricalIndexListingId, .ExportPath = exportFolder})
        Assert.True(File.Exists(Path.Combine(root, "Plats_1900", "Misc_Old", "1902-Misc_Old-0002.tif")))
    End Sub

    <Fact>
    Public Sub HistoricalIndexInformationWritesTheListingsAndImagesXmlForIDoc()
        ' The XML store holds only this test's rows, so the whole-store export can be checked
        ' exactly.
        Dim processor As New HistoricalIndexProcessor(XmlConnectionString)
        Dim open As New HistoricalIndexListingEntity With {.Name = "Deeds"}
        processor.SaveListing(open)
        ' The restricted child is expected to be left out of historic.xml.
        Dim closed As New HistoricalIndexListingEntity With {.Name = "Adoptions", .ParentId = open.HistoricalIndexListingId, .Restricted = True}
        processor.SaveListing(closed)
        ' The relative path keeps its trailing backslash, and the XML is expected to carry it
        ' unchanged.
        processor.SaveImage(New HistoricalIndexImageEntity With {.HistoricalIndexListingId = open.HistoricalIndexListingId, .PageNumber = 3, .RelativePath = "deeds\", .FileName = "d3.tif"})
        Dim folder As String = _NewFolder()

        Dim results = processor.ExportHistoricalIndexInformation(folder)

        Assert.Empty(results.Errors)
        ' One exported listing and one image: the restricted listing counts for neither.
        Assert.Equal(1, results.ExportedDocumentCount)
        Assert.Equal(1, results.ExportedImageCount)
        Dim listings = XDocument.Load(Path.Combine(folder, "historic.xml"))
        ' Only "Deeds" is written. IsRestricted is written as the XML boolean "false", and a
        ' listing without a parent gets ParentId 0.
        Assert.Equal({"Deeds|false|0"}, listings.Root.Elements().Select(Function(l) $"{l.Element("Name").Value}|{l.Element("IsRestricted").Value}|{l.Element("ParentId").Value}"))
        Dim images = XDocument.Load(Path.Combine(folder, "historic_images.xml"))
        Assert.Equal({$"{open.HistoricalIndexListingId}|d3.tif|deeds\|3"}, images.Root.Elements().Select(Function(i) $"{i.Element("HistoricalIndexListingId").Value}|{i.Element("FileName").Value}|{i.Element("RelativePath").Value}|{i.Element("PageNumber").Value}"))

        ' A folder that doesn't exist yields one entry in Errors and zero images, not an
        ' exception.
        Dim failed = processor.ExportHistoricalIndexInformation(Path.Combine(folder, "missing"))
        Assert.Single(failed.Errors)
        Assert.Equal(0, failed.ExportedImageCount)
    End Sub

#End Region

#Region "Images"

    <Fact>
    Public Sub ImageRecordsAreAddedFoundByDocumentAndPathAndUpdated()
        Dim document As New DocumentEntity With {.DocumentNumber = "IMG-1", .ReturnToSelectionName = ""}
        _Add(document)
        Dim processor As New ImageProcessor(ConnectionString)
        Dim first As New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 1, .RelativePath = "img1\", .Filename = "1.tif"}
        ' AddImageEntity fills first.ImageId, which the update below relies on.
        processor.AddImageEntity(first)
        ' The second image differs in ImageTypeId 2, which GetPrintImageInfosForDocument reports
        ' as private.
        processor.AddImageEntity(New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 2, .ImageTypeId = 2, .RelativePath = "img1\", .Filename = "2.tif"})

        ' The path and file name change together, so the image is found only under the new path.
        processor.UpdateImageFileAndPath(first.ImageId, "img1-moved\", "01.tif")
        ' The second argument is 2. Only the image that has page number 2 and image type 2 gets a
        ' LastModified date.
        processor.UpdateLastModifiedDateToNow(document.DocumentId, 2)

        Assert.Equal({"01.tif"}, processor.GetImagesByPath("img1-moved\").Select(Function(i) i.Filename))
        ' Both images come back, the moved one with its new path, ordered by page for a stable
        ' comparison.
        Assert.Equal({"img1-moved\01.tif", "img1\2.tif"}, processor.GetImagesByDocumentId(document.DocumentId).OrderBy(Function(i) i.PageNumber).Select(Function(i) i.RelativePath & i.Filename))
        Assert.Equal(2, processor.GetImagesForDocuments(New List(Of Integer) From {document.DocumentId}).Count)
        Dim entities = processor.GetImageEntitiesForDocument(document.DocumentId).OrderBy(Function(i) i.PageNumber).ToList()
        Assert.Null(entities(0).LastModified)
        Assert.NotNull(entities(1).LastModified)
        Assert.Equal({False, True}, processor.GetPrintImageInfosForDocument(document.DocumentId).Select(Function(i) i.IsPrivate))
        entities(1).Filename = "02.tif"
        ' UpdateImage saves the changed file name of an image fetched from the store.
        processor.UpdateImage(entities(1))
        Assert.Equal({"01.tif", "02.tif"}, processor.GetImagesByDocumentId(document.DocumentId).OrderBy(Function(i) i.PageNumber).Select(Function(i) i.Filename))
    End Sub

    <Fact>
    Public Sub ConvertTifToG4KeepsTheOriginalAndRewritesTheFileOnce()
        Dim folder As String = _NewFolder()
        Dim fileName As String = Path.Combine(folder, "scan.tif")
        ' The test image is an 8x3 LZW page with a 2x2 black square in the top-left corner.
        _WriteTiff(fileName, Compression.LZW, 200, {New String() {"##......", "##......", "........"}})
        Dim processor As New ImageProcessor(ConnectionString)

        ' The returned path is the kept copy, named with "_original" before the extension.
        Dim original As String = processor.ConvertTifToG4(fileName)

        Assert.Equal(Path.Combine(folder, "scan_original.tif"), original)
        ' The copy keeps LZW (5), while the file itself is rewritten as Group 4 (4).
        Assert.Equal(5, _Compression(original))
        Assert.Equal(4, _Compression(fileName))
        ' Pixel (1,1) lies inside the black square and (2,1) just outside it, so the pixels
        ' survive the conversion.
        Assert.True(_IsBlack(fileName, 1, 1))
        Assert.False(_IsBlack(fileName, 2, 1))
        ' A second conversion of the same file returns an empty string.
        Assert.Equal("", processor.ConvertTifToG4(fileName))
    End Sub

    <Fact>
    Public Sub ChangeImageResolutionResamplesToTheNewDpi()
        Dim fileName As String = Path.Combine(_NewFolder(), "page.tif")
        ' The source is a white 30x60 page at 300 dpi.
        _WriteTiff(fileName, Compression.NONE, 300, {Enumerable.Repeat(New String("."c, 30), 60).ToArray()})
        Using stream As FileStream = File.OpenRead(fileName)
            Dim source = New TiffDecoder().Read(stream, 0, Nothing)

            ' Width scales by 100/300 and height by 200/300, so 30x60 becomes 10x40. The first
            ' argument is the horizontal dpi and the second the vertical.
            Dim result = New ImageProcessor(ConnectionString).ChangeImageResolution(100, 200, source)

            Assert.Equal({10, 40}, {result.Width, result.Height})
            Assert.Equal({100.0, 200.0}, {result.Resolution.X, result.Resolution.Y})
            ' The source keeps its size, so the resampled image is a separate result.
            Assert.Equal({30, 60}, {source.Width, source.Height})
        End Using
    End Sub

    <Fact>
    Public Sub ConvertPDFToTiffWritesEachPageAsAG4Tiff()
        Dim folder As String = _NewFolder()
        ' A minimal one-page PDF is built by hand: a catalog, a page tree and one page whose
        ' MediaBox is 72x36 points.
        Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For Each body In {"<</Type/Catalog/Pages 2 0 R>>", "<</Type/Pages/Kids[3 0 R]/Count 1>>", "<</Type/Page/Parent 2 0 R/MediaBox[0 0 72 36]>>"}
            ' Each object's byte offset is recorded before it is appended, for the xref table.
            offsets.Add(pdf.Length)
            pdf.Append($"{offsets.Count} 0 obj{body}endobj" & vbLf)
        Next
        Dim xref As Integer = pdf.Length
        ' Each xref line is 20 bytes: a 10-digit offset, a 5-digit generation, a flag, a space and
        ' LF.
        pdf.Append("xref" & vbLf & "0 4" & vbLf & "0000000000 65535 f " & vbLf)
        offsets.ForEach(Sub(offset) pdf.Append($"{offset:D10} 00000 n " & vbLf))
        pdf.Append($"trailer<</Size 4/Root 1 0 R>>{vbLf}startxref{vbLf}{xref}{vbLf}%%EOF{vbLf}")
        ' ASCII keeps one byte per character, so StringBuilder lengths equal the byte offsets in
        ' the xref.
        File.WriteAllText(Path.Combine(folder, "in.pdf"), pdf.ToString(), Encoding.ASCII)
        Dim output As String = Path.Combine(folder, "out.tif")

        Call New ImageProcessor(ConnectionString).ConvertPDFToTiff(Path.Combine(folder, "in.pdf"), output)

        Assert.Equal(4, _Compression(output))
        Using stream As FileStream = File.OpenRead(output)
            Assert.Equal(1, New TiffDecoder().GetFrameCount(stream))
            stream.Seek(0, SeekOrigin.Begin)
            Dim page = New TiffDecoder().Read(stream, 0, Nothing)
            ' At 72 points per inch the page is 1x0.5 inches, and 300x150 pixels matches rendering
            ' it at 300 dpi.
            Assert.Equal({300, 150}, {page.Width, page.Height})
        End Using
    End Sub

    ''' <summary>
    ''' A white rectangle is burned into a copy, a black one is reported; a file that is no TIFF is listed as failed;
    ''' one progress event a file.
    ''' </summary>
    <Fact>
    Public Sub WriteAnnotationDataToFileReportsRedactionsAndBurnsTheOthersIntoACopy()
        Dim folder As String = _NewFolder()
        Dim source As String = Path.Combine(folder, "in", "sub")
        ' The white rectangle covers x 0-3 and y 0-1. The black rectangle starts at (1,2), is 3
        ' wide and 4 high, and carries a creation time.
        Dim xmp As String = "<x:xmpmeta xmlns:x=""adobe:ns:meta/""><Annotations>" &
            "<RectangleData><Location>0,0</Location><Size>4,2</Size><Fill>#FFFFFF</Fill></RectangleData>" &
            "<RectangleData><Location>1,2</Location><Size>3,4</Size><Fill>#000000</Fill><CreationTime>2026-12-01T13:46:00</CreationTime></RectangleData>" &
            "</Annotations></x:xmpmeta>"
        ' The all-black 8x8 page sits two folders below the input folder, so the scan must
        ' recurse.
        _WriteTiff(Path.Combine(source, "page.tif"), Compression.NONE, 200, {Enumerable.Repeat("########", 8).ToArray()}, xmp)
        ' Despite its upper-case extension, this file is picked up and fails as a TIFF.
        File.WriteAllText(Path.Combine(source, "bad.TIFF"), "not a tiff")
        Dim output As String = Path.Combine(folder, "out")
        Directory.CreateDirectory(output)
        Dim progress As New List(Of Integer)
        Dim onProgress = _Subscribe(Of BackgroundWorkerReportedProgress)(progress)

        Call New ImageProcessor(ConnectionString).WriteAnnotationDataToFile(Path.Combine(folder, "in"), output, AnnotationExtractOutputFormats.PipeDelimited)
        DocuProCommonModule.DocuProEventAggregator.GetEvent(Of BackgroundWorkerReportedProgress)().Unsubscribe(onProgress)

        ' The main extract has a header line plus one line, only for the black rectangle.
        Dim report = File.ReadAllLines(Directory.GetFiles(output, "AnnotationRedactionExtract_2*.txt").Single())
        Assert.Equal(2, report.Length)
        ' The fields are full path, file name, page 1, location 1,2, size 3,4, then the creation
        ' time split into a two-digit-year date and a time.
        Assert.Equal($"{Path.Combine(source, "page.tif")}|page.tif|1|1|2|3|4|12/01/26|13:46:00", String.Join("|", report(1).Split("|"c).Take(9)))
        Assert.Contains("bad.TIFF|", File.ReadAllText(Directory.GetFiles(output, "AnnotationRedactionExtract_FailedImages_*.txt").Single()))
        ' The burned copy is written beside the source under the source name plus ".IXROLIA", in
        ' Group 4.
        Dim burned As String = Path.Combine(source, "page.tif.IXROLIA")
        Assert.Equal(4, _Compression(burned))
        ' Pixel (3,1) lies inside the white rectangle and turns white; (3,2) lies just below it
        ' and stays black.
        Assert.False(_IsBlack(burned, 3, 1))
        Assert.True(_IsBlack(burned, 3, 2))
        ' The source file itself is left unburned.
        Assert.True(_IsBlack(Path.Combine(source, "page.tif"), 3, 1))
        ' Two events for two files, the failed file included.
        Assert.Equal(2, progress.Count)
    End Sub

    ''' <summary>Every page of a multipage TIFF gets its annotations burned into the copy.</summary>
    <Fact>
    Public Sub WriteAnnotationDataToFileBurnsEveryPageOfAMultipageTiff()
        Dim folder As String = _NewFolder()
        Dim page As String() = Enumerable.Repeat("########", 8).ToArray()
        ' Both pages are identical, and the same white rectangle is attached to each one.
        _WriteTiff(Path.Combine(folder, "in", "pages.tif"), Compression.NONE, 200, {page, page},
                   "<x:xmpmeta xmlns:x=""adobe:ns:meta/""><Annotations><RectangleData><Location>0,0</Location><Size>4,2</Size><Fill>#FFFFFF</Fill></RectangleData></Annotations></x:xmpmeta>")

        Call New ImageProcessor(ConnectionString).WriteAnnotationDataToFile(Path.Combine(folder, "in"), folder, AnnotationExtractOutputFormats.PipeDelimited)

        Using burned As Tiff = Tiff.Open(Path.Combine(folder, "in", "pages.tif.IXROLIA"), "r")
            ' The copy keeps both pages rather than only the first.
            Assert.Equal(2, burned.NumberOfDirectories())
        End Using
    End Sub

#End Region

End Class
