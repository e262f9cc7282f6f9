' Wraps an image data-access object for database pass-through calls and performs Atalasoft-based
' image work: recompressing TIFFs to Group 4, resampling to a new DPI, handing PDF-to-TIFF
' conversion to a helper, and extracting annotations. The annotation extract walks a directory
' tree of TIFFs and loads each page's XMP or Wang annotation tag into a layer. It writes one
' pipe-delimited record for each selected annotation and moves other selected annotations into
' per-page layers, which are burned into a Group 4 copy. Cancellation arrives through a subscribed
' event that sets a flag, which is checked before each file. Progress is published after each file
' attempted.
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.ServiceModel.Channels
Imports Atalasoft.Annotate
Imports Atalasoft.Annotate.UI
Imports Atalasoft.Imaging
Imports Atalasoft.Imaging.Codec
Imports Atalasoft.Imaging.Codec.Tiff
Imports Atalasoft.Imaging.ImageProcessing
Imports Atalasoft.Imaging.Metadata
Imports Atalasoft.Imaging.WinControls
Imports DocuPro.Common
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Core.Imaging
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Events
Imports DocuProCommon.Interfaces
Imports DocuProCommon.POCO
Imports SoldaZa.DAL

Public Class ImageProcessor

    ''' <summary>
    ''' Data-access object that every database method below forwards to unchanged; it is set once by
    ''' the constructor and never replaced.
    ''' </summary>
    Private ReadOnly _imageDal As ImageDal
    ''' <summary>
    ''' Set by BackgroundWorker_Cancelled when the cancel event fires. WriteAnnotationDataToFile
    ''' checks it before starting each TIFF file, so the file in progress finishes before the loop
    ''' stops.
    ''' </summary>
    Private _annotationWriterIsCancelling As Boolean

#Region "Constructors"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TrivialCode)>
    Public Sub New()

        ' Uses the data-access object's own default connection.
        _imageDal = New ImageDal()

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TrivialCode)>
    Public Sub New(ByVal connectionString As String)

        ' Passes the caller's connection string straight through to the data-access object.
        _imageDal = New ImageDal(connectionString)

    End Sub

#End Region

#Region "Public Methods"

#Region "Data Access Layer Interactions"

    ''' <summary>
    ''' Forwarding methods like this add no validation or transformation; arguments and results pass
    ''' through unchanged.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessPassThrough)>
    Public Sub AddImageEntity(ByVal imageEntityToAdd As ImageEntity)

        _imageDal.AddImageEntity(imageEntityToAdd)

    End Sub

#End Region

#Region "Image Manipulation"

    ''' <summary>
    ''' Uses TIFF G4 compression
    ''' </summary>
    ''' <param name="filePath">File path of file to convert. Must be TIFF format</param>
    ''' <returns>File path of new G4 converted file. Can be the same as original file (compression only).</returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AtalaSoftCode)>
    Public Function ConvertTifToG4(ByVal filePath As String) As String

        ' Load the Image
        Dim fi As New FileInfo(filePath)
        ' Encoder settings made here matter only when the file is actually re-encoded below.
        Dim enc As New TiffEncoder()

        enc.Compression = TiffCompression.Group4FaxEncoding

        ' These two lines of code remove a meaningless tag from TIFF headers that interferes with auto file type detection
        enc.TiffTags = New TiffTagCollection()
        ' If the tag is found, its data is set to 0; otherwise a new tag with data 0 is added, so
        ' the encoder carries that value either way.
        Dim tagToRemove As TiffTag = enc.TiffTags.LookupTag(TiffTagID.PhotometricInterpretation)
        If tagToRemove IsNot Nothing Then
            tagToRemove.Data = 0
        Else
            tagToRemove = New TiffTag(TiffTagID.PhotometricInterpretation, 0)
            enc.TiffTags.Add(tagToRemove)
        End If

        Dim newFilePath As String = ""
        ' Tag 259 is the TIFF Compression tag, read from the first page (index 0); only that page
        ' decides whether the whole file is re-encoded.
        Dim compressionValue As Integer = Convert.ToInt32(TiffDecoder.GetTiffTag(259, filePath, 0).Data)

        ' When the file is already Group 4, nothing is moved or written and the method returns an
        ' empty string; otherwise it returns the path the original was renamed to.
        If compressionValue <> 4 Then ' 4 indicates file is G4 encoded
            ' rename original file then save new file with original name; this is necessary, otherwise a file
            ' already exists exception is thrown as the original image is still in use
            newFilePath = $"{fi.FullName.Replace(fi.Extension, String.Empty)}_original{fi.Extension}"
            ' Finds an unused backup name: scan.tif first tries scan_original.tif, then
            ' scan_original_1.tif, scan_original_2.tif and so on, until no file with that name
            ' exists.
            Dim appendNumber As Integer = 1
            While File.Exists(newFilePath)
                newFilePath = $"{fi.FullName.Replace(fi.Extension, String.Empty)}{"_original"}_{appendNumber}{fi.Extension}"
                appendNumber += 1
            End While

            ' rename the original tif file
            File.Move(filePath, newFilePath)

            ' read in the newly renamed file and save it in its place with the new compression
            Using fileSystemImageSource As New BitonalFileSystemImageSource(newFilePath, True)
                ' FileMode.Create writes under the original name, which is free after the move.
                ' The bitonal source reads from the renamed backup, which stays on disk
                ' afterwards.
                Using fileStream As New IO.FileStream(fi.FullName, IO.FileMode.Create)
                    enc.Save(fileStream, fileSystemImageSource, Nothing)
                End Using
            End Using

        End If

        ' Empty when no conversion was needed; otherwise this is the backup path, while the
        ' re-encoded file keeps the name filePath.
        Return newFilePath

    End Function

    ''' <summary>
    ''' Changes the resolution of the image to the specified x and y dpi
    ''' </summary>
    ''' <param name="x">Resolution in X</param>
    ''' <param name="y">Resolution in Y</param>
    ''' <param name="sourceImage">Source image to modify. Will not be touched.</param>
    ''' <returns>New image file with specified resolution.</returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AtalaSoftCode)>
    Public Function ChangeImageResolution(ByVal x As Integer, ByVal y As Integer, ByVal sourceImage As AtalaImage) As AtalaImage

        ' Scale on each axis is target DPI over source DPI, so the physical size stays the same.
        ' Example: a 1700x2200 image at 200 dpi, asked for 300x300, gets scale 1.5 and becomes
        ' 2550x3300.
        Dim newDPI As Dpi = New Dpi(x, y, ResolutionUnit.DotsPerInch)
        Dim xScale As Single = CType(newDPI.X, Single) / CType(sourceImage.Resolution.X, Single)
        Dim yScale As Single = CType(newDPI.Y, Single) / CType(sourceImage.Resolution.Y, Single)
        Dim scaleVector As New PointF(xScale, yScale)

        Dim newSize As New SizeF(scaleVector.X * sourceImage.Width, scaleVector.Y * sourceImage.Height)

        ' ToSize truncates fractions, so a scaled width of 1275.9 becomes 1275 pixels.
        Dim resolutionCommand As New ResampleCommand(newSize.ToSize())
        Dim result As AtalaImage = resolutionCommand.Apply(sourceImage).Image
        ' The resample changes only the pixel count; the new DPI is stamped on the result
        ' afterwards so that pixels over DPI match the source's inches.
        result.Resolution = newDPI
        Return result

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AtalaSoftCode)>
    Public Sub ConvertPDFToTiff(ByVal sourceFilePath As String, ByVal outputFilePath As String)

        ' The conversion is left entirely to this helper; both paths are passed to it unchanged.
        Dim ixroliaAtalasoft As New IxroliaAtalasoft.IxroliaAtalasoft

        ixroliaAtalasoft.ConvertPdfToTiff(sourceFilePath, outputFilePath)

    End Sub

#End Region

#Region "Database Requests"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessPassThrough)>
    Public Function GetImagesByDocumentId(ByVal documentId As Integer) As List(Of ImageInfo)

        Return _imageDal.GetImagesByDocumentId(documentId)

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessPassThrough)>
    Public Function GetImagesForDocuments(ByVal documentIds As List(Of Integer)) As List(Of ImageInfo)

        Return _imageDal.GetImagesForDocuments(documentIds)

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessPassThrough)>
    Public Sub UpdateImageFileAndPath(ByVal imageId As Integer, ByVal relativePath As String, ByVal fileName As String)

        _imageDal.UpdateImageFileAndPath(imageId, relativePath, fileName)

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessPassThrough)>
    Public Sub UpdateLastModifiedDateToNow(ByVal documentId As Integer, ByVal pageNumber As Integer)

        _imageDal.UpdateLastModifiedDateToNow(documentId, pageNumber)

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessPassThrough)>
    Public Function GetImageEntitiesForDocument(ByVal documentId As Integer) As List(Of ImageEntity)

        Return _imageDal.GetImageEntitiesForDocument(documentId)

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessPassThrough)>
    Public Function GetImageTypeEntities() As List(Of ImageTypeEntity)

        Return _imageDal.GetImageTypeEntities()

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessPassThrough)>
    Public Function GetPrintImageInfosForDocument(ByVal documentId As Integer) As List(Of PrintImageInfo)

        Return _imageDal.GetPrintImageInfosForDocument(documentId)

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessPassThrough)>
    Public Sub UpdateImage(ByVal currentImage As ImageEntity)

        _imageDal.UpdateImage(currentImage)

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessPassThrough)>
    Public Function GetImagesByPath(path As String) As List(Of PathCorrectionImage)

        Return _imageDal.GetImagesByPath(path)

    End Function


#End Region

#End Region

#Region "Annotations"
#Region "Public Methods"
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AtalaSoftCode)>
    Public Sub WriteAnnotationDataToFile(ByVal sourceFilePath As String, ByVal outputFilePath As String, ByVal outputFormat As AnnotationExtractOutputFormats, Optional ByVal burnedFilePath As String = "")
        Dim backgroundWorkerCancelledEventSub As Action(Of Boolean) = AddressOf BackgroundWorker_Cancelled
        DocuProCommonModule.DocuProEventAggregator.GetEvent(Of BackgroundWorkerCancelled).Subscribe(backgroundWorkerCancelledEventSub)
        ' sourceFilePath is treated as a directory root, and every subfolder under it is searched.
        Dim workspace As New DirectoryInfo(sourceFilePath)
        ' Fill colours are compared against these exact opaque ARGB values, so a near-black or
        ' semi-transparent fill does not match.
        Dim whiteColor As Color = Color.FromArgb(255, 255, 255, 255)
        Dim blackColor As Color = Color.FromArgb(255, 0, 0, 0)

        ' Each report name carries a timestamp to the second, built with the invariant culture so
        ' the name has the same form on any machine locale.
        Dim outputFileName As String = $"AnnotationRedactionExtract_{Now.ToString("yyyy-MM-dd_HH-mm-ss", CultureInfo.InvariantCulture)}.txt"
        Dim errorFileName As String = $"AnnotationRedactionExtract_FailedImages_{Now.ToString("yyyy-MM-dd_HH-mm-ss", CultureInfo.InvariantCulture)}.txt"
        Dim wangTaggedFileNames As String = $"AnnotationRedactionExtract_ImagesWithWangTags_{Now.ToString("yyyy-MM-dd_HH-mm-ss", CultureInfo.InvariantCulture)}.txt"
        Try

            ' False truncates any existing extract of the same name; the header row lists the
            ' pipe-separated columns.
            Using textWriter As StreamWriter = New StreamWriter(Path.Combine(outputFilePath, outputFileName), False)
                textWriter.WriteLine("FullImagePath|FileName|PageNum|AnnoX|AnnoY|AnnoW|AnnoH|Date|Timestamp|AnnotationType|AnnotationText|Font|Size|Style")
                ' Only .tif and .tiff are matched, ignoring case. Burned copies end in .IXROLIA,
                ' so later runs never pick them up.
                Dim tiffList As List(Of FileInfo) = workspace.EnumerateFiles("*.*", SearchOption.AllDirectories).Where(Function(x) String.Equals(x.Extension, ".tif", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(x.Extension, ".tiff", StringComparison.OrdinalIgnoreCase)).ToList()


                For Each tiffFileInfo As FileInfo In tiffList
                    ' Checked only between files. A file already being processed runs to
                    ' completion, and the remaining files are left untouched.
                    If _annotationWriterIsCancelling Then Exit For
                    Try

                        ' A fresh viewer for each file, used here only as a container for the
                        ' layers loaded from that file.
                        Using annotateViewer As New AnnotateViewer()
                        Dim tiffFile As New TiffFile()
                        Dim img As New Annotation()
                        Dim layersWithAnnotations As New List(Of LayerAnnotation)
                        Using tiffReadStream As New FileStream(tiffFileInfo.FullName, FileMode.Open, FileAccess.Read)
                            tiffFile.Read(tiffReadStream)
                            Dim imageCount As Integer = tiffFile.Images.Count
                            ' Exactly one layer is added per page, including an empty one when the
                            ' page has no annotation tag, so a layer's position equals its page's
                            ' position for the numbering and burning below.
                            For i As Integer = 0 To imageCount - 1
                                ' Tag 700 is the TIFF XMP tag; when a page has both XMP and Wang
                                ' data, only the XMP data is loaded.
                                Dim xmpTag = tiffFile.Images(i).Tags.LookupTag(CType(700, TiffTagID))
                                Dim wangTag = tiffFile.Images(i).Tags.LookupTag(TiffTagID.WangAnnotation)

                                If xmpTag IsNot Nothing Then
                                    Dim layer = New LayerAnnotation()
                                    annotateViewer.Annotations.Layers.Add(layer)
                                    annotateViewer.Annotations.CurrentLayer = layer
                                    annotateViewer.Annotations.Load(xmpTag.Data, layer, AnnotationDataFormat.Xmp)
                                ElseIf wangTag IsNot Nothing Then
                                    Dim layer = New LayerAnnotation()
                                    annotateViewer.Annotations.Layers.Add(layer)
                                    annotateViewer.Annotations.CurrentLayer = layer
                                    annotateViewer.Annotations.Load(wangTag.Data, layer, AnnotationDataFormat.Wang)

                                    ' Opened in append mode, so the list gets one line per
                                    ' Wang-tagged page, and a multi-page file can appear several
                                    ' times.
                                    Using wangReadStream As StreamWriter = New StreamWriter(Path.Combine(outputFilePath, wangTaggedFileNames), True)
                                        wangReadStream.WriteLine($"{tiffFileInfo.FullName}")
                                    End Using

                                Else
                                    Dim layer As New LayerAnnotation()
                                    annotateViewer.Annotations.Layers.Add(layer)
                                End If
                            Next

                            ' Page numbers are 1-based and count layers in order, matching the
                            ' page index plus one.
                            Dim pageNumber As Integer = 0

                            For Each layer As LayerAnnotation In annotateViewer.Annotations.Layers
                                pageNumber += 1
                                ' Every page gets a burn layer, even an empty one, which keeps
                                ' layersWithAnnotations aligned with frame numbers.
                                Dim newLayer As New LayerAnnotation()
                                For Each annotation As AnnotationUI In layer.Items
                                    img = New Annotation With {
            .File = tiffFileInfo
        }
                                    ' Because Not binds tighter than OrElse, two kinds of
                                    ' annotation go only to the burn layer and are not written to
                                    ' the extract: text annotations whose fill is missing or not
                                    ' opaque black, and rectangles with an opaque white fill.
                                    If Not (annotation.GetType IsNot GetType(TextAnnotation) OrElse CType(annotation, TextAnnotation).Fill IsNot Nothing AndAlso CType(annotation, TextAnnotation).Fill.Color = blackColor) OrElse annotation.GetType Is GetType(RectangleAnnotation) AndAlso CType(annotation, RectangleAnnotation).Fill IsNot Nothing AndAlso CType(annotation, RectangleAnnotation).Fill.Color = whiteColor Then
                                        newLayer.Items.Add(annotation)  'This layer will be used to burn the annotations for every document
                                        Continue For
                                    End If
                                    ' Of what remains, only three kinds are written: rectangles
                                    ' with any fill (white ones were already taken above), text
                                    ' annotations with blank text and a black fill, and hotspots.
                                    ' Anything else, such as black-filled text with visible text
                                    ' or unfilled rectangles, is neither written nor burned.
                                    If Not ((annotation.GetType Is GetType(RectangleAnnotation) AndAlso CType(annotation, RectangleAnnotation).Fill IsNot Nothing) OrElse (annotation.GetType Is GetType(TextAnnotation) AndAlso String.IsNullOrWhiteSpace(DirectCast(annotation, TextAnnotation).Text) AndAlso CType(annotation, TextAnnotation).Fill.Color = blackColor) OrElse annotation.GetType Is GetType(HotSpotAnnotation)) Then
                                        Continue For
                                    End If

                                    ' Every written record is flagged as non-text, including the
                                    ' blank black-filled text annotations.
                                    img.IsTextAnnotation = False

                                    img.AnnotationLocation = annotation.Location
                                    img.AnnotationSize = annotation.Size

                                    ' It is necessary for the CreationTime property to be with the Culture format because is giving different
                                    ' date and time format depending on the computer where is running, for instance for people running in United States
                                    ' the date format will be month/day/year like this: 06/06/2018 1:46 PM 
                                    img.CreationDate = annotation.CreationTime.Date.ToString("MM/dd/yy", DateTimeFormatInfo.InvariantInfo)
                                    ' TimeSpan.ToString uses its invariant constant format
                                    ' (hh:mm:ss, plus fractional seconds when nonzero), so unlike
                                    ' the date this part does not depend on culture.
                                    img.CreationTime = annotation.CreationTime.TimeOfDay.ToString
                                    img.Page = pageNumber
                                    ' Written as soon as each annotation is found, so records
                                    ' already written stay in the extract even if the file fails
                                    ' later.
                                    textWriter.WriteLine(img.ToString(outputFormat))
                                Next
                                layersWithAnnotations.Add(newLayer)
                            Next
                            annotateViewer.Dispose()
                        End Using

                        ' A copy is burned only when at least one page has items in its burn
                        ' layer; a file whose annotations were all extracted or skipped produces
                        ' no copy.
                        If layersWithAnnotations.Any(Function(layer) layer.Items.Count > 0) Then
                            Dim editor As New TiffDecoder
                            Using tiffReadStream As FileStream = File.OpenRead(tiffFileInfo.FullName)
                                Dim imageFrameCount As Integer = editor.GetFrameCount(tiffReadStream)
                                Dim outputFileFullPath As String
                                If Not String.IsNullOrWhiteSpace(burnedFilePath) Then
                                    ' .IXROLIA is appended after the full file name, so p1.tif
                                    ' becomes p1.tif.IXROLIA. The copy goes into burnedFilePath
                                    ' when given, otherwise beside the source.
                                    outputFileFullPath = $"{burnedFilePath}\{tiffFileInfo.Name}{".IXROLIA"}"
                                Else
                                    outputFileFullPath = $"{tiffFileInfo.FullName}{".IXROLIA"}"
                                End If

                                Dim attempt As Integer = 0
                                Dim uniqueOutputFullPath As String = outputFileFullPath
                                While File.Exists(uniqueOutputFullPath)
                                    attempt += 1
                                    ' "(n)" goes before the first ".tif", found ignoring case, and
                                    ' is always applied to the base path. For example,
                                    ' p1.tif.IXROLIA becomes p1(1).tif.IXROLIA, then
                                    ' p1(2).tif.IXROLIA.
                                    uniqueOutputFullPath = outputFileFullPath.Insert(outputFileFullPath.IndexOf(".TIF", StringComparison.OrdinalIgnoreCase), String.Format("({0})", attempt))
                                End While

                                Using annotateObject As AnnotateViewer = New AnnotateViewer With {.MultipageAnnotateMode = True}
                                    With annotateObject
                                        .Images.Clear()
                                        .Annotations.Layers.Clear()
                                        For frame As Integer = 0 To imageFrameCount - 1
                                            .Annotations.Layers.Clear()
                                            ' Rewinds before each frame so the decoder reads the
                                            ' stream from its start; the frame index then selects
                                            ' the page.
                                            tiffReadStream.Seek(0, SeekOrigin.Begin)
                                            Dim documentImage As AtalaImage = editor.Read(tiffReadStream, frame, Nothing)
                                            ' Relies on the alignment built above: frame n takes
                                            ' the burn layer made from layer n.
                                            Dim layerAnnotations As LayerAnnotation = layersWithAnnotations(frame)
                                            .Images.Add(documentImage)
                                            .Image = documentImage
                                            .Annotations.Layers.Add(layerAnnotations)
                                            .Annotations.CurrentLayer = layerAnnotations
                                            ' Layers are cleared for each frame, so Burn applies
                                            ' only that page's layer to that page's image.
                                            .Burn() 'burn all the annotations into the image plus additional annotations to replace
                                        Next

                                        ' All burned pages are written as one multipage Group 4
                                        ' TIFF at the unique path found above.
                                        .Save(uniqueOutputFullPath, New TiffEncoder(TiffCompression.Group4FaxEncoding))
                                        .Images.Dispose()
                                    End With
                                End Using
                            End Using
                        End If
                        End Using
                    Catch ex As Exception
                        ' A failing file is logged as path|message in the appended failures
                        ' report, and the loop moves on to the next file instead of stopping.
                        Using errorTextWriter As StreamWriter = New StreamWriter(Path.Combine(outputFilePath, errorFileName), True)
                            errorTextWriter.WriteLine("{0}|{1}", tiffFileInfo.FullName, ex.Message)
                        End Using

                    Finally
                        ' Published once for each attempted file, whether it succeeded or failed,
                        ' with 0 as the payload; a file skipped because of cancellation is not
                        ' counted.
                        DocuProCommonModule.DocuProEventAggregator.GetEvent(Of BackgroundWorkerReportedProgress).Publish(0)
                    End Try
                Next
            End Using

        Catch ex As Exception
            ' Errors outside the per-file handler, such as failing to create the extract, are
            ' rethrown with their original stack trace, and the Finally block still unsubscribes.
            Throw

        Finally
            ' Unsubscribes the same delegate instance that was subscribed, so the handler does not
            ' outlive this call.
            DocuProCommonModule.DocuProEventAggregator.GetEvent(Of BackgroundWorkerCancelled).Unsubscribe(backgroundWorkerCancelledEventSub)
        End Try

    End Sub
#End Region
#Region "Private Methods"
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TrivialCode)>
    Private Sub BackgroundWorker_Cancelled(obj As Boolean)
        ' The event's Boolean payload is ignored; any publication of the event requests
        ' cancellation.
        _annotationWriterIsCancelling = True
    End Sub
#End Region
#End Region

End Class
