' Business layer for recorded documents. It wraps a set of lazily created data-access objects,
' passes most calls straight through to them, and adds its own logic in a few areas. The API
' search path parses an XML query into search criteria and applies the caller's permissions,
' departments and a result cap. It then attaches each document's page images as base64 data, after
' burning in any redaction rectangles found in the image's embedded XMP metadata. The export path
' starts from base rows and runs loaders in a fixed order; most loaders rebuild the row objects
' and carry forward only the fields that earlier loaders filled. Other methods compute book
' roll-over, validate and save book types, sources and return methods, and rebuild the links
' between sources and return methods in a required order.
Imports DocuProCommon
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Extensions
Imports SoldaZa.DAL
Imports DocuProCommon.Criteria
Imports DocuProCommon.DocumentAPI
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Text
Imports System.Drawing.Imaging
Imports DocuProCommon.Enums
Imports DocuProCommon.iDocSync
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports DocuProCommon.POCO.Results
Imports DocuProCommon.Export
Imports MoreLinq
Imports DocumentImage = DocuProCommon.POCO.DocumentImage
Imports Document = DocuProCommon.DocumentAPI.Document

''' <summary>
''' Instance state is only the connection string and the lazy DAL holders, so behaviour depends on
''' which connection string the instance was built with.
''' </summary>
Public Class DocumentProcessor
#Region "Private Variables"

    ''' <summary>
    ''' Upper bound on documents returned by an API search. A resultsLimit in the query can lower
    ''' this cap but never raise it.
    ''' </summary>
    Private Const max_api_results = 500
    ''' <summary>
    ''' Format for the createdate of API attachments: abbreviated weekday, unpadded day, abbreviated
    ''' month, 12-hour time with seconds and AM/PM designator, then four-digit year. Day and month
    ''' names follow the current culture because ToString gets no culture argument.
    ''' </summary>
    Private Const api_request_datetime_format = "ddd d MMM hh:mm:ss tt yyyy"

#End Region
#Region "Instance Variables"
    ''' <summary>
    ''' Each DAL is wrapped in Lazy, so it is built only when a method first reads .Value and is
    ''' then reused for the rest of this instance's life. The factories are wired up in
    ''' _InitializeDals.
    ''' </summary>
    Private _documentClassDal As Lazy(Of DocumentClassDal)
    Private _documentDal As Lazy(Of DocumentDal)
    Private _bookTypeDal As Lazy(Of BookTypeDal)
    Private _userDal As Lazy(Of UserDal)
    Private _optionsDal As Lazy(Of OptionsDal)
    Private _instrumentDal As Lazy(Of InstrumentDal)
    Private _assessorNumberDal As Lazy(Of AssessorNumberDal)
    Private _departmentDal As Lazy(Of DepartmentDal)
    Private _relatedDocumentDal As Lazy(Of RelatedDocumentDal)
    ''' <summary>
    ''' Used by the export loaders for parties, assessors, classes, collateral, custom fields, fees
    ''' and legals.
    ''' </summary>
    Private _idocSyncDal As Lazy(Of iDocExportDal)
    ''' <summary>
    ''' Nothing or blank makes every DAL use its parameterless constructor.
    ''' </summary>
    Private ReadOnly _connectionString As String
#End Region

#Region "Constructor"
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Public Sub New()
        ' Leaves _connectionString as Nothing, so every DAL falls back to its parameterless
        ' constructor.
        _InitializeDals()
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Public Sub New(connectionString As String)
        ' The Lazy factories read this field when a DAL is first used, not when it is assigned
        ' here. Because the field is ReadOnly, the value cannot change between those two moments.
        _connectionString = connectionString
        _InitializeDals()
    End Sub
#End Region

#Region "Public Properties"


#End Region


#Region "Private Properties"
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Function _BurnAnnotationData(fullPathToImage As String) As Bitmap
        ' The XMP text comes from a raw byte read of the file that is separate from the decoded
        ' image below. The same path is therefore opened twice, once by each read.
        Dim xmpData = _GetXMPDataFromImage(fullPathToImage)
        ' The loaded file and the burned copy are released before returning, so the file is not
        ' held open.
        Using loadedImage As Image = Image.FromFile(fullPathToImage)
            Dim currentBitmap As Image = loadedImage
            ' Without XMP data, the loaded image itself becomes the source of the returned copy,
            ' so no redaction burning and no bitonal conversion take place.
            If Not String.IsNullOrWhiteSpace(xmpData) Then
                'Burn the annotations if there were any.
                Using pageCopy As New Bitmap(loadedImage)
                    currentBitmap = _BurnAnnotations(pageCopy, xmpData)
                End Using
            End If
            ' In the no-XMP case this disposes loadedImage a second time, which Image allows. In
            ' the burned case it disposes the bitonal result after it has been copied.
            Using currentBitmap
                ' A fresh Bitmap is returned so the caller owns an image with no tie to the file
                ' or to the intermediates, all of which are disposed on exit. The caller must
                ' dispose the returned bitmap.
                Return New Bitmap(currentBitmap)
            End Using
        End Using
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Function _BurnAnnotations(bmp As Bitmap, xmp As String) As Bitmap

        ' Draws the page onto a 32-bit premultiplied ARGB canvas, paints the redaction rectangles
        ' for the detected XMP layout, then returns a bitonal copy. The input bitmap is left
        ' unchanged and remains the caller's to dispose.
        Dim xmp_xml As New Xml.XmlDocument
        ' Create a new bitmap same size.
        Dim newbitmap =
    New Bitmap(bmp.Width, bmp.Height, PixelFormat.Format32bppPArgb)

        ' Get it to the same resolution.
        newbitmap.SetResolution(
    bmp.HorizontalResolution, bmp.VerticalResolution)

        ' Make a Graphics object for the result Bitmap.
        Dim gr = Graphics.FromImage(newbitmap)

        ' Copy the source image into the new bitmap.
        gr.DrawImageUnscaled(bmp, 0, 0)

        ' LoadXml throws on malformed XMP text, and nothing here catches it. In
        ' _LoadDocumentAPIImages that exception text becomes the image entry's Value.
        xmp_xml.LoadXml(xmp)
        'Check the version and handle accordingly
        Dim atalasoftVersion =
        _GetAtalasoftVersionNumberFromXMPData(xmp_xml)
        ' Burn in the annotations.
        Dim annotationRedactionRoot As String = String.Empty
        ' The three child paths are evaluated relative to each node that annotationRedactionRoot
        ' matches.
        Dim locationNode As String = String.Empty
        Dim sizeNode As String = String.Empty
        Dim rotationNode As String = String.Empty
        ' The version picks the XML layout. For 7.2, rectangles are //Items/RectangleData nodes
        ' with direct Location, Size and Rotation children. For 6.5, they are
        ' //RectangleAnnotation nodes with those values under Data.
        If Convert.ToDouble(atalasoftVersion) >= 7 Then
            annotationRedactionRoot = "//Items/RectangleData"
            locationNode = "Location"
            sizeNode = "Size"
            rotationNode = "Rotation"
        ElseIf (Convert.ToDouble(atalasoftVersion) < 7) AndAlso
       (Convert.ToDouble(atalasoftVersion) >= 1) Then
            ' Any version below 1, including the 0 returned when no CreatorTool node exists,
            ' matches neither branch: the XPath strings stay empty and no redaction is burned.
            annotationRedactionRoot = "//RectangleAnnotation"
            locationNode = "Data/Location"
            sizeNode = "Data/Size"
            rotationNode = "Data/Rotation"
        End If
        ' When no layout was chosen, the canvas keeps an unmarked copy of the page, and that copy
        ' is still converted to bitonal below.
        If annotationRedactionRoot <> String.Empty Then _BurnRedactions(gr, xmp_xml, annotationRedactionRoot,
    locationNode, sizeNode, rotationNode)

        ' The Graphics object is released before the canvas is converted and disposed.
        gr.Dispose()


        ' Convert the new image to bitonal.
        Dim result = newbitmap.ToBitonal()
        ' The canvas is disposed here, and result is returned for the caller to dispose.
        newbitmap.Dispose()

        Return result
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Sub _BurnRedactions(graphics As Graphics, xmpXmlDocument As Xml.XmlDocument, redactionRootNode As String, locationNode As String, sizeNode As String, rotationNode As String)
        ' Each matching node becomes one black filled rectangle. If a node lacks any of the three
        ' child paths, SelectSingleNode returns Nothing and reading InnerText throws, which ends
        ' the whole burn for the page.
        For Each node As Xml.XmlNode In xmpXmlDocument.SelectNodes(redactionRootNode)
            ' Get the information from the AnnotationNote
            Dim strLocation As String =
            node.SelectSingleNode(locationNode).InnerText
            ' Location text is split on commas, with x before the comma and y after it; "120,45"
            ' gives x 120 and y 45. CDec parses each part with the current culture.
            Dim coordParts() As String = strLocation.Split(","c)
            Dim x As Decimal = CDec(coordParts(0))
            Dim y As Decimal = CDec(coordParts(1))
            Dim strSize As String = node.SelectSingleNode(sizeNode).
        InnerText
            coordParts = strSize.Split(","c)
            ' The first Size component is passed as the rectangle's width argument and the second
            ' as its height argument. Fix truncates toward zero, so "200.7,50.2" produces a
            ' rectangle 200 wide and 50 tall.
            Dim height As Decimal = CDec(coordParts(0))
            Dim width As Decimal = CDec(coordParts(1))
            ' Rotation is read in degrees, which is the unit Matrix.RotateAt expects.
            Dim rotation As Single = CSng(node.SelectSingleNode(rotationNode).InnerText)
            Dim currentAnnotationRectangle As Rectangle =
        New Rectangle(CInt(Fix(x)), CInt(Fix(y)), CInt(Fix(height)), CInt(Fix(width)))

            ' Set up a Matrix for a rotation transform.
            Using matrix As New Matrix

                ' Rotating about the top-left corner keeps that corner at the stored Location
                ' while the rest of the rectangle turns around it.
                matrix.RotateAt(rotation, New PointF(currentAnnotationRectangle.Left, currentAnnotationRectangle.Top))
                ' Set the matrix as the world transform. The rectangle will be transformed accordingly by the Graphics g.
                graphics.Transform = matrix
                ' Paint the rotated rectangle.
                graphics.FillRectangle(Brushes.Black, currentAnnotationRectangle)

                '' Reset the transform to the default identity matrix. Not strictly necessary
                'since we're only using this to paint rectangles for redaction.

                graphics.ResetTransform()

            End Using
        Next

    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Function _GetAtalasoftVersionNumberFromXMPData(x As Xml.XmlDocument) As Decimal
        ' Get all CreatorTool nodes
        Dim nodesCreator = x.GetElementsByTagName("xmp:CreatorTool")
        ' Now read each node and get atalasoft version

        Dim atalasoftVersion As Decimal = 0
        ' Every CreatorTool element is parsed in turn and each one overwrites the result, so the
        ' last one in document order decides. With no such element, 0 is returned and no
        ' redactions are burned.
        For Each aNode As Xml.XmlNode In nodesCreator
            Dim creatorText As String = aNode.InnerText
            ' Keeps the text starting two characters before the last dot: "Tool 7.2" becomes "
            ' 7.2" and "Tool 10.5" becomes "10.5". Text without a dot, or with fewer than two
            ' characters before it, makes Substring throw.
            creatorText = creatorText.Substring(creatorText.LastIndexOf(".", StringComparison.OrdinalIgnoreCase) - 2)
            ' Removes the leading space that a one-digit major version leaves behind, so TryParse
            ' sees only the number.
            creatorText = creatorText.TrimStart(" "c)
            ' TryParse uses the current culture. A value it rejects aborts the burn with
            ' InvalidOperationException, which the image loader records as that image's Value.
            If Not Decimal.TryParse(creatorText, atalasoftVersion) Then
                Throw New InvalidOperationException("The version of Atalasoft " + creatorText +
                                    " is incompatible with the XMP data for this document")
            End If
        Next
        Return atalasoftVersion
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Function _BuildCriteriaFromXMLSearchCriteria(ByVal xmlSearchCriteria As String, ByRef searchCriteria As DocumentSearchCriteria(Of DocumentAPISearchResultItem)) As DocumentSearchCriteria(Of DocumentAPISearchResultItem)
        ' Because the parameter is ByRef, a Nothing argument is replaced by a new criteria object.
        ' The caller's variable and the return value then refer to that same object.
        If searchCriteria Is Nothing Then searchCriteria = New DocumentSearchCriteria(Of DocumentAPISearchResultItem)
        ' Every searchFilters element anywhere in the XML is collected, so the query may place
        ' them at any depth.
        Dim tempListXElement = XDocument.Parse(xmlSearchCriteria).Descendants("searchFilters").ToList

        ' Single-value filters are applied first. Every filter in both passes gets the Equals
        ' operator regardless of the XML.
        _BuildSingleCriteriaFromXMLSearchCriteria(searchCriteria, tempListXElement, SearchOperators.Equals)

        ' The range pass runs last, so a valid RECORDINGDATE range replaces any begin date the
        ' single pass set and also sets the end date.
        _BuildRangeCriteriaFromXMLSearchCriteria(searchCriteria, tempListXElement, SearchOperators.Equals)


        Return searchCriteria
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Sub _BuildRangeCriteriaFromXMLSearchCriteria(ByVal searchCriteria As DocumentSearchCriteria(Of DocumentAPISearchResultItem), searchXML As IEnumerable(Of XElement), searchOperator As SearchOperators)
        ' Only RangeFilter elements below the collected searchFilters are visited. Each one needs
        ' a name attribute, or reading .Value on the missing attribute throws.
        Dim names = searchXML.Descendants("RangeFilter")
        For Each node As XElement In names
            If node.Name = "RangeFilter" Then
                ' The VB Value extension returns the first matching descendant's text, or Nothing
                ' when the element is absent. Nothing fails IsDate, so that range is ignored.
                Dim searchTo As String = node.Descendants("endExclusive").Value
                Dim searchFrom As String = node.Descendants("beginInclusive").Value
                ' Names are upper-cased so matching ignores case. Range names other than
                ' RECORDINGDATE are ignored.
                Dim searchFilterName As String = node.Attribute("name").Value.ToUpper
                Select Case searchFilterName
                    Case "RECORDINGDATE"
                        ' Both bounds must parse as dates, and begin must not be after end;
                        ' otherwise no date filter is set.
                        If IsDate(searchTo) AndAlso IsDate(searchFrom) Then
                            'the other problem is that search from is higher than search to - so you get no results
                            'so add a time to search from and searchTo is the whole day not 12:00:00AM so time the end time to 23:59:59
                            If CDate(searchFrom) <= CDate(searchTo) Then
                                Dim newSearchFrom As DateTime = CDate(searchFrom)
                                ' The end bound is moved to the last second of its day: a date
                                ' given at midnight becomes that date at 23:59:59, so documents
                                ' recorded during the final day are included. The short-date text
                                ' is reparsed by CDate under the same culture.
                                Dim adjustedSearchTo As String = String.Format("{0} 23:59:59", CDate(searchTo).ToShortDateString())
                                Dim newSearchTo As DateTime = CDate(adjustedSearchTo)

                                ' The begin bound keeps whatever time the XML gave, which is
                                ' midnight when only a date is present.
                                searchCriteria.RecordedDateBeginFilter = CDate(searchFrom)
                                searchCriteria.RecordedDateEndFilter = newSearchTo
                                searchCriteria.RecordedDateSearchOperator = searchOperator
                            End If
                        End If
                End Select
            Else
                'no params so just get all
                searchCriteria = _BuildCriteriaFromXMLSearchCriteria(String.Empty, searchCriteria)
            End If


        Next
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Sub _BuildSingleCriteriaFromXMLSearchCriteria(ByRef searchCriteria As DocumentSearchCriteria(Of DocumentAPISearchResultItem),
                                                          ByVal searchXML As IEnumerable(Of XElement), ByVal searchOperator As SearchOperators)
        ' Each Filter element's text is the value, and its name attribute picks the criteria
        ' field. Unknown names are ignored, and later filters with the same name overwrite earlier
        ' ones, except RECORDINGDATE.
        Dim names = searchXML.Descendants("Filter")
        For Each node As XElement In names
            If node.Name = "Filter" Then
                Dim searchFor As String = node.Value
                Dim searchFilterName As String = node.Attribute("name").Value.ToUpper
                Select Case searchFilterName
                    Case "RECORDINGDATE"
                        ' The begin date is set only when the criteria does not already hold one,
                        ' so among Filter elements the first RECORDINGDATE wins.
                        If Not IsDate(searchCriteria.RecordedDateBeginFilter) Then
                            'the begin date has been set already and it's a range so don't overwrite so last filter name overwrites next
                            'this means the second to begin dates in the xml will not be used - only use 1 per field for ranges
                            searchCriteria.RecordedDateBeginFilter = CDate(searchFor)
                            searchCriteria.RecordedDateSearchOperator = searchOperator
                        End If

                    Case "DOCID"
                        ' CInt throws on non-numeric text, and that exception stops the whole API
                        ' search.
                        searchCriteria.DocumentId = CInt(searchFor)
                        searchCriteria.DocumentIdSearchOperator = searchOperator

                    Case "DOCNUMBER"
                        ' Text filters are copied exactly as given, with no trimming or case
                        ' change.
                        searchCriteria.DocumentNumber = searchFor
                        searchCriteria.DocumentNumberSearchOperator = searchOperator

                    Case "INSTRUMENT"
                        searchCriteria.InstrumentCode = searchFor
                        searchCriteria.InstrumentCodeSearchOperator = searchOperator

                    Case "FILENUMBER"
                        searchCriteria.FileNumber = searchFor
                        searchCriteria.FileNumberSearchOperator = searchOperator

                    Case "ASSESSOR"
                        searchCriteria.AssessorNumber = searchFor
                        searchCriteria.AssessorNumberSearchOperator = searchOperator
                End Select
            End If


        Next
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Function _GetXMPDataFromImage(fullPathToImage As String) As String
        Dim utf8 As New UTF8Encoding
        Dim xmpData = String.Empty
        ' Opens the file read-only and loads all of it into memory. The bytes are then decoded as
        ' UTF-8 only to locate the XMP packet, whose markup sits as plain text inside the binary
        ' image.
        Using stream As New FileStream(fullPathToImage, FileMode.Open, FileAccess.Read)
            ' The array upper bound is Length - 1, so the buffer holds exactly Length bytes.
            Dim contents((stream.Length) - 1) As Byte
            stream.Read(contents, 0, CInt(stream.Length))
            Dim imageString As String = utf8.GetString(contents)
            'Get embedded xmp data string for this page
            Dim xmpIndexStart As Integer = imageString.IndexOf("<x:xmpmeta", StringComparison.OrdinalIgnoreCase)
            ' A match at index 0 is treated the same as no match. When no packet is found, an
            ' empty string is returned, which the burn code reads as no annotations.
            If xmpIndexStart > 0 Then
                ' Adds the 12 characters of "</x:xmpmeta>" so the closing tag is kept. A start at
                ' 40 and a closing tag at 500 give an end of 512 and a 472-character packet.
                Dim xmpIndexEnd As Integer = imageString.IndexOf("</x:xmpmeta>", StringComparison.OrdinalIgnoreCase) + 12
                xmpData = imageString.Substring(xmpIndexStart, xmpIndexEnd - xmpIndexStart)
            End If
        End Using
        Return xmpData
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Sub _InitializeDals()
        ' Each lambda is only stored here; the matching _Load function runs on the first .Value
        ' read. An instance that never touches a DAL therefore never constructs it.
        _documentDal = New Lazy(Of DocumentDal)(Function() _LoadDocumentDal)
        _documentClassDal = New Lazy(Of DocumentClassDal)(Function() _LoadDocumentClassDal)
        _optionsDal = New Lazy(Of OptionsDal)(Function() _LoadOptionsDal)
        _userDal = New Lazy(Of UserDal)(Function() _LoadUserDal)
        _instrumentDal = New Lazy(Of InstrumentDal)(Function() _LoadInstrumentDal)
        _bookTypeDal = New Lazy(Of BookTypeDal)(Function() _LoadBookTypeDal)
        _assessorNumberDal = New Lazy(Of AssessorNumberDal)(Function() _LoadAddessorNumberDal)
        _departmentDal = New Lazy(Of DepartmentDal)(Function() _LoadDepartmentDal)
        _relatedDocumentDal = New Lazy(Of RelatedDocumentDal)(Function() _LoadRelatedDocumentDal)
        _idocSyncDal = New Lazy(Of iDocExportDal)(Function() _LoadIDocSyncDal)
    End Sub

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Function _LoadAddessorNumberDal() As AssessorNumberDal
        ' Whitespace counts as blank, so a connection string of spaces behaves like Nothing. All
        ' the _Load functions below apply this same rule.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New AssessorNumberDal
        End If
        Return New AssessorNumberDal(_connectionString)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Function _LoadDepartmentDal() As DepartmentDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New DepartmentDal
        End If
        Return New DepartmentDal(_connectionString)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Function _LoadRelatedDocumentDal() As RelatedDocumentDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New RelatedDocumentDal
        End If
        Return New RelatedDocumentDal(_connectionString)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Function _LoadIDocSyncDal() As iDocExportDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New iDocExportDal
        End If
        Return New iDocExportDal(_connectionString)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Function _LoadBookTypeDal() As BookTypeDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New BookTypeDal
        End If
        Return New BookTypeDal(_connectionString)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Function _LoadDocumentAPIImages(documentId As Integer, documentCreateDate As DateTime, includeImages As Boolean, authorizedToViewPrivateImages As Boolean, authorizedToViewNonValidatedImages As Boolean, isDocumentValidated As Boolean) As Document.documentSetDocumentAttachments
        ' Builds one attachment group per document with an entry for every image row, whether or
        ' not that entry's content is included. Permissions and includeImages decide only whether
        ' an entry receives data.
        Dim attachments As New Document.documentSetDocumentAttachments
        Dim images As List(Of Entities.ImageEntity) = _documentDal.Value.GetImagesForDocument(documentId)
        Dim privateImageTypeIds As List(Of Integer) = New List(Of Integer)
        ' With no image rows, multiimage is never created and the loop below does not run.
        If images.Any Then
            attachments.multiimage = New Document.documentSetDocumentAttachmentsMultiimage()
            attachments.multiimage.image = New List(Of Document.documentSetDocumentAttachmentsMultiimageImage)
            attachments.multiimage.code = "Public"
            attachments.multiimage.createdate = documentCreateDate.ToString(api_request_datetime_format)
            ' The attachment id is the document id with a ".A0" suffix, so 1234 becomes "1234.A0".
            attachments.multiimage.documentid = String.Format("{0}.A0", documentId)
            attachments.multiimage.mimetype = "application/mpdoc"
            attachments.multiimage.modificationdate = ""
            attachments.multiimage.title = "Attachment1"
            'Just get private types once for speed of load
            privateImageTypeIds = _documentDal.Value.GetPrivateImageTypeIds
        End If

        ' Declared outside the Try so the Catch can still write the exception text into the entry
        ' being built.
        Dim currentImage As Document.documentSetDocumentAttachmentsMultiimageImage = New Document.documentSetDocumentAttachmentsMultiimageImage

        For Each image As Entities.ImageEntity In images
            Try
                currentImage = New Document.documentSetDocumentAttachmentsMultiimageImage()
                currentImage.mimetype = "image/tiff"
                ' With includeImages False, every entry is added with only its mime type set and
                ' an empty Value.
                If includeImages Then
                    ' An image is visible when it has no type id, its type is not private, or the
                    ' caller may view private images. A private type with
                    ' authorizedToViewPrivateImages False leaves the entry empty.
                    If Not image.ImageTypeId.HasValue OrElse (Not privateImageTypeIds.Contains(image.ImageTypeId.Value) OrElse (privateImageTypeIds.Contains(image.ImageTypeId.Value) AndAlso authorizedToViewPrivateImages)) Then
                        ' Images of a document that is not validated also need the
                        ' non-validated-images permission. Images of validated documents pass this
                        ' check without it.
                        If isDocumentValidated OrElse (Not isDocumentValidated AndAlso authorizedToViewNonValidatedImages) Then
                            ' The resource_path option is read again for each visible image. The
                            ' file is expected at resource_path, then images, then RelativePath
                            ' and Filename.
                            Dim resourcePath As String = _optionsDal.Value.GetOptionValue(New OptionCriteria() With {.OptionKey = "resource_path"})
                            Dim combinedPath As String = Path.Combine(resourcePath, "images", image.RelativePath, image.Filename)
                            If File.Exists(combinedPath) Then
                                ' Annotations are burned into the pixels before encoding, so the
                                ' redacted areas are solid black in the returned data.
                                Using bmp As Bitmap = _BurnAnnotationData(combinedPath)
                                    Dim bytes As Byte() = bmp.ToMemoryStream().ToArray()
                                    currentImage.Value = Convert.ToBase64String(bytes)
                                End Using
                            Else
                                ' A missing file is reported as text inside Value instead of being
                                ' thrown, so one bad path does not end the search.
                                currentImage.Value = $"File.Exists fails for the path: {combinedPath}"
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Any failure for one image, including XMP parse or version errors, becomes that
                ' entry's Value, and the loop moves on to the next image.
                currentImage.Value = ex.ToString()
            End Try
            ' The entry is added in every case, so the list holds one entry per image row, in the
            ' order GetImagesForDocument returned them.
            attachments.multiimage.image.Add(currentImage)
        Next
        Return attachments
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Function _LoadDocumentClassDal() As DocumentClassDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New DocumentClassDal
        End If
        Return New DocumentClassDal(_connectionString)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Function _LoadDocumentDal() As DocumentDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New DocumentDal
        End If
        Return New DocumentDal(_connectionString)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Function _LoadInstrumentDal() As InstrumentDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New InstrumentDal
        End If
        Return New InstrumentDal(_connectionString)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Function _LoadOptionsDal() As OptionsDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New OptionsDal
        End If
        Return New OptionsDal(_connectionString)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Private Function _LoadUserDal() As UserDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New UserDal
        End If
        Return New UserDal(_connectionString)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FileServices)>
    Private Sub _SetFileBytesAndRemoveInvalidFiles(documentImages As List(Of DocumentImage))
        ' Rebuilds the caller's list in place. Rows whose ImagePath does not exist are dropped,
        ' and the rest keep their order and get OriginalFileBytes set to the file size in bytes.
        Dim tempList As New List(Of DocumentImage)
        tempList.AddRange(documentImages)
        ' The same list object is cleared rather than replaced, so the caller's reference sees the
        ' filtered result.
        documentImages.Clear()
        For Each doc As DocumentImage In tempList
            If File.Exists(doc.ImagePath) Then
                Dim file As FileInfo = New FileInfo(doc.ImagePath)
                doc.OriginalFileBytes = file.Length
                documentImages.Add(doc)
            End If
        Next
    End Sub

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Sub _UpdateReturnMethods(documentSources As List(Of DocumentSource), documentReturnMethods As List(Of DocumentReturnMethod))
        'Get a list of all of the return method iDs that are already in the DB
        Dim existingMethodIds As HashSet(Of Integer) = New HashSet(Of Integer)(_documentDal.Value.GetReturnMethodsForSelection(Nothing).Select(Function(returnMethod) returnMethod.Value.Value))
        ' Ids of the submitted methods, new ones included. Any stored id missing from this set is
        ' deleted below.
        Dim currentMethodIds As HashSet(Of Integer) = New HashSet(Of Integer)(documentReturnMethods.Select(Function(returnMethod) returnMethod.ReturnMethodID))
        ' A CustomerDal is built on each call here instead of being held lazily like the other
        ' DALs.
        Dim customerDal As CustomerDal = If(String.IsNullOrWhiteSpace(_connectionString), New CustomerDal, New CustomerDal(_connectionString))
        'Get the IDs that are currently in the DB that need removed
        Dim deletedMethodIds As List(Of Integer) = existingMethodIds.Where(Function(p) Not currentMethodIds.Contains(p)).ToList()
        ' IsNew decides between insert and update. The id a new item carries before insert is the
        ' one that sources list in AllowedReturnTypes.
        Dim newReturnMethods As List(Of DocumentReturnMethod) = documentReturnMethods.Where(Function(item) item.IsNew).ToList()
        Dim existingReturnMethods As List(Of DocumentReturnMethod) = documentReturnMethods.Where(Function(item) Not item.IsNew).ToList()
        'Delete the return methods that are no longer on the screen
        For Each deletedId As Integer In deletedMethodIds
            'If the return method is the default for customer, clear that first
            customerDal.ClearDefaultReturnMethodForSpecificMethod(deletedId)
            ' Sources that default to the method are cleared next, so no customer or source still
            ' points at it when the delete runs.
            _documentDal.Value.ClearDefaultReturnMethodIDOnSource(deletedId)
            _documentDal.Value.DeleteReturnMethod(deletedId)
        Next
        'Insert the new return methods
        For Each returnMethod In newReturnMethods
            ' The id is captured before the insert because AddReturnMethod may change
            ' returnMethod.ReturnMethodID. Sources listing the old id are then rewritten to the
            ' new one; if the insert turns -1 into 42, a source list of 3 and -1 becomes 3 and 42.
            Dim tempRtnMeth = returnMethod.ReturnMethodID
            _documentDal.Value.AddReturnMethod(returnMethod)
            For Each source As DocumentSource In documentSources.Where(Function(item) item.AllowedReturnTypes.Contains(tempRtnMeth))
                source.AllowedReturnTypes.Remove(tempRtnMeth)
                ' These rewritten lists are what _UpdateSources later writes as source links,
                ' which is why return methods must be saved before sources.
                source.AllowedReturnTypes.Add(returnMethod.ReturnMethodID)
            Next
        Next
        'Update the existing return methods
        For Each returnMethod As DocumentReturnMethod In existingReturnMethods
            ' Existing methods are updated by their stored ids, which sources already list, so no
            ' rewriting is needed for them.
            _documentDal.Value.UpdateReturnMethod(returnMethod)
        Next
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AttachedFileHandler)>
    Private Sub _UpdateSources(documentSources As List(Of DocumentSource))
        'Get a list of all of the source IDs that are already in the DB
        Dim existingSourceIds As HashSet(Of Integer) = New HashSet(Of Integer)(_documentDal.Value.GetSources().Select(Function(source) source.SourceID))
        ' Stored sources whose ids are absent from this set are deleted below.
        Dim currentSourceIds As HashSet(Of Integer) = New HashSet(Of Integer)(documentSources.Select(Function(source) source.SourceID))
        Dim customerDal As CustomerDal = If(String.IsNullOrWhiteSpace(_connectionString), New CustomerDal, New CustomerDal(_connectionString))
        'Get the IDs that are currently in the DB that need removed
        Dim deletedSourceIds As List(Of Integer) = existingSourceIds.Where(Function(p) Not currentSourceIds.Contains(p)).ToList()
        ' A SourceID of 0 marks an unsaved source. Every other id is treated as stored and is
        ' updated.
        Dim newSources As List(Of DocumentSource) = documentSources.Where(Function(item) item.SourceID = 0).ToList()
        Dim existingSources As List(Of DocumentSource) = documentSources.Where(Function(item) item.SourceID <> 0).ToList()
        'Delete the source types that are no longer on the screen
        For Each deletedId As Integer In deletedSourceIds
            'If the source is the default for customer, clear that first
            customerDal.ClearDefaultSourceTypeForSpecificSource(deletedId)
            ' The delete runs only after customer defaults pointing at the source have been
            ' cleared.
            _documentDal.Value.DeleteSource(deletedId)
        Next
        'Insert the new source types
        For Each source As DocumentSource In newSources
            ' The links written below use source.SourceID as it stands after AddSource, so a new
            ' source's links depend on AddSource setting that id.
            _documentDal.Value.AddSource(source)
        Next
        'Update the existing sources
        For Each source As DocumentSource In existingSources
            _documentDal.Value.UpdateSource(source)
        Next
        ' The caller has already removed every source-return-method link. New and existing sources
        ' are combined so that each one's allowed return methods are written back from scratch;
        ' deleted sources are left out.
        Dim sourcesToUpdateReturnMethodsForList As List(Of DocumentSource) = New List(Of DocumentSource)()
        sourcesToUpdateReturnMethodsForList.AddRange(newSources)
        sourcesToUpdateReturnMethodsForList.AddRange(existingSources)
        For Each source In sourcesToUpdateReturnMethodsForList.Where(Function(item) item.AllowedReturnTypes.Any)
            For Each returnMethodID In source.AllowedReturnTypes
                ' Writes one link row per allowed return method. _UpdateReturnMethods has already
                ' rewritten these ids to stored ids.
                _documentDal.Value.AddSourceReturnMethodRecord(source.SourceID, returnMethodID)
            Next
        Next
    End Sub
    Private Function _ValidateBookType(bookType As BookType, bookLabel As String) As List(Of ValidationItem)
        ' Collects every problem instead of stopping at the first. SaveBookType saves only when
        ' this list comes back empty, so warnings block a save just as critical items do.
        Dim validationItems As List(Of ValidationItem) = New List(Of ValidationItem)()
        Dim showVolCertConfig As String = _optionsDal.Value.GetOptionValue(New OptionCriteria("show_volcert"))
        ' The vol/cert check is active only when show_volcert equals "true", ignoring case. Any
        ' other text or a blank value turns it off.
        Dim showVolCert As Boolean = Not String.IsNullOrWhiteSpace(showVolCertConfig) AndAlso showVolCertConfig.Equals("true", StringComparison.OrdinalIgnoreCase)
        ' The name clash check runs even when TypeName is blank, before the blank check below adds
        ' its own item.
        Dim isBookTypeNameInUse As Boolean = _bookTypeDal.Value.IsBookTypeNameUsed(bookType.TypeName, bookType.BookTypeID)
        If isBookTypeNameInUse Then
            validationItems.Add(New ValidationItem("Book Type name already exists. Please enter another name.", ErrorSeverity.Critical, ValidationTypes.Saving))
        End If
        If String.IsNullOrWhiteSpace(bookType.TypeName) Then
            validationItems.Add(New ValidationItem(String.Format("{0} Type Name cannot be blank.", bookLabel), ErrorSeverity.Critical, ValidationTypes.Saving))
        End If
        If showVolCert AndAlso String.IsNullOrWhiteSpace(bookType.CurrentVolCertName) Then
            ' The label in the message is volcert_display as stored. Unlike GetVolCertLabel, no
            ' default is substituted when that option is blank.
            Dim volCertLabel = _optionsDal.Value.GetOptionValue(New OptionCriteria("volcert_display"))
            validationItems.Add(New ValidationItem(String.Format("Current {0} has no value.", volCertLabel), ErrorSeverity.Warning, ValidationTypes.Saving))
        End If
        If bookType.AutoBook Then
            If String.IsNullOrWhiteSpace(bookType.CurrentBookName) Then
                validationItems.Add(New ValidationItem("AutoBook is enabled but Current Book does not have a value.", ErrorSeverity.Warning, ValidationTypes.Saving))
            End If
            ' A page value of 0 counts as missing, just like no value at all.
            If Not bookType.NextAvailablePage.HasValue OrElse bookType.NextAvailablePage.Value = 0 Then
                validationItems.Add(New ValidationItem("AutoBook is enabled but Next Available Page does not have a value.", ErrorSeverity.Warning, ValidationTypes.Saving))
            End If
            If Not bookType.MaxAvailablePages.HasValue OrElse bookType.MaxAvailablePages.Value = 0 Then
                validationItems.Add(New ValidationItem("AutoBook is enabled but Max Pages does not have a value.", ErrorSeverity.Warning, ValidationTypes.Saving))
            End If
        End If
        ' AssociatedInstruments must not be Nothing. An empty list only produces a warning, which
        ' still blocks a validated save.
        If Not bookType.AssociatedInstruments.Any Then
            validationItems.Add(New ValidationItem("Book Type has not been assigned any Instruments.", ErrorSeverity.Warning, ValidationTypes.Saving))
        End If
        Return validationItems
    End Function


    ''' <summary>
    ''' This method loads related document and image information related to all documents in a result set that is currently being exported.
    ''' </summary>
    ''' <param name="baseResults">The exported document results.</param>
    ''' <param name="includeImages">Indicates whether or not to include related document images</param>
    ''' <param name="includePrivateImages">Indicates whether or not to include related document private images</param>
    Private Sub _LoadRelatedDocumentsForExport(baseResults As List(Of DocumentExportResult), includeImages As Boolean, includePrivateImages As Boolean)
        ' Ids of all exported documents, used to fetch links in both directions for the whole
        ' result set with two calls instead of one per document.
        Dim documentIds As List(Of Integer) = baseResults.Select(Function(item) item.DocumentId).ToList()
        Dim relatedToDocuments As List(Of RelatedToDocument)
        Dim relatedFromDocuments As List(Of RelatedFromDocument)
        Dim allImages As List(Of DocumentImage) = New List(Of DocumentImage)()
        Dim imageCriteria As GetDocumentImagesCriteria = New GetDocumentImagesCriteria()
        relatedFromDocuments = _relatedDocumentDal.Value.GetRelatedFromDocumentsByDocumentId(documentIds)
        relatedToDocuments = _relatedDocumentDal.Value.GetRelatedToDocumentsByDocumentIdForExport(documentIds)
        'The from documents images are added to the to documents, so load them all at once.
        If includeImages Then
            ' The same criteria object is reused for both image loads, so the private-image
            ' setting applies to both.
            imageCriteria.IncludePrivateImages = includePrivateImages
            ' Images are loaded for the documents on the far side of each link, not for the
            ' exported documents themselves.
            imageCriteria.DocumentIds = relatedToDocuments.Select(Function(item) item.RelatedDocumentId).ToList()
            allImages = _documentDal.Value.GetDocumentImagesForDocuments(imageCriteria)
        End If
        'add to from documents
        For Each relatedToDocument As RelatedToDocument In relatedToDocuments
            ' SingleOrDefault requires each DocumentId to appear at most once in baseResults, or
            ' it throws. Links whose DocumentId is not in the result set are dropped.
            Dim docResult = baseResults.SingleOrDefault(Function(item) item.DocumentId = relatedToDocument.DocumentId)
            If docResult IsNot Nothing Then
                Dim relatedImages As List(Of DocumentImage) =
                    allImages.Where(Function(item) item.DocumentId = relatedToDocument.RelatedDocumentId).ToList()
                ' Without includeImages, allImages stays empty, so links are still attached but
                ' carry no images.
                If relatedImages.Any Then
                    relatedToDocument.Images.AddRange(relatedImages)
                End If
                docResult.RelatedToDocuments.Add(relatedToDocument)
            End If
        Next
        'get images only for from documents
        If includeImages Then
            imageCriteria.DocumentIds = relatedFromDocuments.Select(Function(item) item.RelatedDocumentId).ToList()
            ' allImages is replaced, so each direction sees only the images of its own related
            ' documents.
            allImages = _documentDal.Value.GetDocumentImagesForDocuments(imageCriteria)
        End If
        'add from documents
        For Each relatedFromDocument In relatedFromDocuments
            Dim docResult = baseResults.SingleOrDefault(Function(item) item.DocumentId = relatedFromDocument.DocumentId)
            If docResult IsNot Nothing Then
                Dim relatedImages As List(Of DocumentImage) =
               allImages.Where(Function(item) item.DocumentId = relatedFromDocument.RelatedDocumentId).ToList()
                If relatedImages.Any Then
                    relatedFromDocument.Images.AddRange(relatedImages)
                End If
                docResult.RelatedFromDocuments.Add(relatedFromDocument)
            End If
        Next

    End Sub
    Private Sub _LoadPartiesForExport(ByRef baseResults As List(Of DocumentExportResult))
        Dim allParties As List(Of DocumentParty) = _idocSyncDal.Value.GetPartiesForDocuments(baseResults.Select(Function(item) item.DocumentId).ToList())
        ' Group Join gives each result the parties for its DocumentId, including an empty group
        ' when it has none.
        Dim baseResultsWithParties = (From result In baseResults
            Group Join party In allParties On result.DocumentId Equals party.DocumentID Into foundParties = Group
            Select result, foundParties).ToList()
        ' DefaultIfEmpty yields one row per party, or a single row when there are none. Every row
        ' for a document is a new object holding the full party list, so a document with three
        ' parties yields three identical rows of three parties each.
        Dim flattenedResults = (From result In baseResultsWithParties
                               From party In result.foundParties.DefaultIfEmpty()
                               Select New DocumentExportResult() With
                               {.CustomFields = result.result.CustomFields, .DocumentId = result.result.DocumentId, .DocumentNumber = result.result.DocumentNumber, .DocumentNumberPadded = result.result.DocumentNumberPadded, .Pages = result.result.Pages, .CreateDateTime = result.result.CreateDateTime, .Book = result.result.Book, .Page = result.result.Page, .VolCert = result.result.VolCert, .InstrumentName = result.result.InstrumentName, .IsRestricted = result.result.IsRestricted, .RecordDateTime = result.result.RecordDateTime, .DocumentDate = result.result.DocumentDate, .ReturnTo = result.result.ReturnTo, .ReturnAddressLine1 = result.result.ReturnAddressLine1, .ReturnAddressLine2 = result.result.ReturnAddressLine2, .ReturnCity = result.result.ReturnCity, .ReturnState = result.result.ReturnState, .ReturnZip = result.result.ReturnZip, .DateReturned = result.result.DateReturned, .ValidatedDate = result.result.ValidatedDate, .Notes = result.result.Notes, .Consideration = result.result.Consideration, .UCCDescription = result.result.UCCDescription, .FileNumber = result.result.FileNumber, .ReleasedBy = result.result.ReleasedBy, .ExpirationDate = result.result.ExpirationDate, .MortgageAmount = result.result.MortgageAmount, .InstrumentId = result.result.InstrumentId, .BookTypeName = result.result.BookTypeName, .DepartmentName = result.result.DepartmentName, .Images = result.result.Images, .FieldGroupID = result.result.FieldGroupID, .Parties = result.foundParties.ToList()}).ToList()
        ' DistinctBy keeps the first row for each DocumentId, leaving each document once with all
        ' its parties. Through ByRef, the caller's list now holds these new objects. Only the
        ' fields named in the copy survive, so legals, related documents and extended fields must
        ' be loaded after this step.
        baseResults = flattenedResults.DistinctBy(Function(item) item.DocumentId).ToList()
    End Sub

    Private Sub _LoadAssessorNumbersForExport(ByRef baseResults As List(Of DocumentExportResult))

        ' Assessor rows for every exported document are fetched in one call and joined on
        ' DocumentId.
        Dim allAssessors As List(Of DocumentAssessor) = _idocSyncDal.Value.GetAssessorNumbersForDocuments(baseResults.Select(Function(item) item.DocumentId).ToList())
        Dim baseResultsWithAssesors = (From result In baseResults
            Group Join number In allAssessors On result.DocumentId Equals number.DocumentId Into foundAssesors = Group
            Select result, foundAssesors).ToList()
        ' The copy carries parties, legals and related documents, so it must run after those
        ' loaders. Collaterals, classes, fees and NDRIN parties are not copied, so their loaders
        ' must come after this one.
        Dim flattenedResults = (From result In baseResultsWithAssesors
                                From number In result.foundAssesors.DefaultIfEmpty()
                                Select New DocumentExportResult() With
                                {.CustomFields = result.result.CustomFields, .DocumentId = result.result.DocumentId, .DocumentNumber = result.result.DocumentNumber, .DocumentNumberPadded = result.result.DocumentNumberPadded, .Pages = result.result.Pages, .CreateDateTime = result.result.CreateDateTime, .Book = result.result.Book, .Page = result.result.Page, .VolCert = result.result.VolCert, .InstrumentName = result.result.InstrumentName, .IsRestricted = result.result.IsRestricted, .RecordDateTime = result.result.RecordDateTime, .DocumentDate = result.result.DocumentDate, .ReturnTo = result.result.ReturnTo, .ReturnAddressLine1 = result.result.ReturnAddressLine1, .ReturnAddressLine2 = result.result.ReturnAddressLine2, .ReturnCity = result.result.ReturnCity, .ReturnState = result.result.ReturnState, .ReturnZip = result.result.ReturnZip,
            .DateReturned = result.result.DateReturned,
            .ValidatedDate = result.result.ValidatedDate,
            .Notes = result.result.Notes,
            .Consideration = result.result.Consideration,
            .UCCDescription = result.result.UCCDescription,
            .FileNumber = result.result.FileNumber,
            .ReleasedBy = result.result.ReleasedBy,
            .ExpirationDate = result.result.ExpirationDate,
            .MortgageAmount = result.result.MortgageAmount,
            .InstrumentId = result.result.InstrumentId,
            .BookTypeName = result.result.BookTypeName,
            .DepartmentName = result.result.DepartmentName,
            .FieldGroupID = result.result.FieldGroupID,
            .Images = result.result.Images,
            .RelatedToDocuments = result.result.RelatedToDocuments,
            .RelatedFromDocuments = result.result.RelatedFromDocuments,
            .Parties = result.result.Parties,
            .Legals = result.result.Legals,
            .Assessors = result.foundAssesors.ToList()}).ToList()
        ' Folds the per-assessor rows back to one object per document, the same way the parties
        ' loader does.
        baseResults = flattenedResults.DistinctBy(Function(item) item.DocumentId).ToList()
    End Sub
    Private Sub _LoadClassesForExport(ByRef baseResults As List(Of DocumentExportResult))

        ' Class rows for every exported document are fetched in one call and joined on DocumentId.
        Dim allClasses As List(Of iDocSync.DocumentClass) = _idocSyncDal.Value.GetClassesForDocuments(baseResults.Select(Function(item) item.DocumentId).ToList())
        Dim baseResultsWithClasses = (From result In baseResults
            Group Join documentClass In allClasses On result.DocumentId Equals documentClass.DocumentId Into foundClasses = Group
            Select result, foundClasses).ToList()
        ' The copy carries collaterals and the CustomFields object, so it runs after the
        ' collateral and custom field loaders. Fees and NDRIN parties are not copied.
        Dim flattenedResults = (From result In baseResultsWithClasses
                                From documentClass In result.foundClasses.DefaultIfEmpty()
                                Select New DocumentExportResult() With
            {.DocumentId = result.result.DocumentId, .DocumentNumber = result.result.DocumentNumber, .DocumentNumberPadded = result.result.DocumentNumberPadded, .Pages = result.result.Pages, .CreateDateTime = result.result.CreateDateTime, .Book = result.result.Book, .Page = result.result.Page, .VolCert = result.result.VolCert, .InstrumentName = result.result.InstrumentName, .IsRestricted = result.result.IsRestricted, .RecordDateTime = result.result.RecordDateTime, .DocumentDate = result.result.DocumentDate, .ReturnTo = result.result.ReturnTo, .ReturnAddressLine1 = result.result.ReturnAddressLine1, .ReturnAddressLine2 = result.result.ReturnAddressLine2, .ReturnCity = result.result.ReturnCity, .ReturnState = result.result.ReturnState, .ReturnZip = result.result.ReturnZip,
            .DateReturned = result.result.DateReturned,
            .ValidatedDate = result.result.ValidatedDate,
            .Notes = result.result.Notes,
            .Consideration = result.result.Consideration,
            .UCCDescription = result.result.UCCDescription,
            .FileNumber = result.result.FileNumber,
            .ReleasedBy = result.result.ReleasedBy,
            .ExpirationDate = result.result.ExpirationDate,
            .MortgageAmount = result.result.MortgageAmount,
            .InstrumentId = result.result.InstrumentId,
            .BookTypeName = result.result.BookTypeName,
            .DepartmentName = result.result.DepartmentName,
            .FieldGroupID = result.result.FieldGroupID,
            .Images = result.result.Images,
            .RelatedToDocuments = result.result.RelatedToDocuments,
            .RelatedFromDocuments = result.result.RelatedFromDocuments,
            .Parties = result.result.Parties,
            .Legals = result.result.Legals,
            .Assessors = result.result.Assessors,
            .Collaterals = result.result.Collaterals,
            .CustomFields = result.result.CustomFields,
            .Classes = result.foundClasses.ToList()}).ToList()
        ' Folds the rows back to one object per document, each holding its full class list.
        baseResults = flattenedResults.DistinctBy(Function(item) item.DocumentId).ToList()
    End Sub
    Private Sub _LoadCollateralInformationForExport(ByRef baseResults As List(Of DocumentExportResult))

        ' Collateral rows for every exported document are fetched in one call and joined on
        ' DocumentId.
        Dim allCollaterals As List(Of DocumentCollateral) = _idocSyncDal.Value.GetCollateralInformationForDocuments(baseResults.Select(Function(item) item.DocumentId).ToList())
        Dim baseResultsWithCollateral = (From result In baseResults
            Group Join collateral In allCollaterals On result.DocumentId Equals collateral.DocumentId Into foundCollaterals = Group
            Select result, foundCollaterals).ToList()
        ' The copy carries assessors but not classes, fees or NDRIN parties, so those loaders must
        ' follow this one.
        Dim flattenedResults = (From result In baseResultsWithCollateral
                                From collateral In result.foundCollaterals.DefaultIfEmpty()
                                Select New DocumentExportResult() With
                                {.CustomFields = result.result.CustomFields, .DocumentId = result.result.DocumentId, .DocumentNumber = result.result.DocumentNumber, .DocumentNumberPadded = result.result.DocumentNumberPadded, .Pages = result.result.Pages, .CreateDateTime = result.result.CreateDateTime, .Book = result.result.Book, .Page = result.result.Page, .VolCert = result.result.VolCert, .InstrumentName = result.result.InstrumentName, .IsRestricted = result.result.IsRestricted, .RecordDateTime = result.result.RecordDateTime, .DocumentDate = result.result.DocumentDate, .ReturnTo = result.result.ReturnTo, .ReturnAddressLine1 = result.result.ReturnAddressLine1, .ReturnAddressLine2 = result.result.ReturnAddressLine2, .ReturnCity = result.result.ReturnCity, .ReturnState = result.result.ReturnState, .ReturnZip = result.result.ReturnZip,
            .DateReturned = result.result.DateReturned,
            .ValidatedDate = result.result.ValidatedDate,
            .Notes = result.result.Notes,
            .Consideration = result.result.Consideration,
            .UCCDescription = result.result.UCCDescription,
            .FileNumber = result.result.FileNumber,
            .ReleasedBy = result.result.ReleasedBy,
            .ExpirationDate = result.result.ExpirationDate,
            .MortgageAmount = result.result.MortgageAmount,
            .InstrumentId = result.result.InstrumentId,
            .BookTypeName = result.result.BookTypeName,
            .DepartmentName = result.result.DepartmentName,
            .FieldGroupID = result.result.FieldGroupID,
            .Images = result.result.Images,
            .RelatedToDocuments = result.result.RelatedToDocuments,
            .RelatedFromDocuments = result.result.RelatedFromDocuments,
            .Parties = result.result.Parties,
            .Legals = result.result.Legals,
            .Assessors = result.result.Assessors,
            .Collaterals = result.foundCollaterals.ToList()}).ToList()
        ' Folds the rows back to one object per document, each holding its full collateral list.
        baseResults = flattenedResults.DistinctBy(Function(item) item.DocumentId).ToList()
    End Sub
    Private Sub _LoadCustomFieldsFor(baseResults As List(Of DocumentExportResult))
        ' Unlike the other loaders, this one changes the existing result objects instead of
        ' rebuilding them. The later copy steps keep the values because the classes, fees and
        ' NDRIN copies carry the CustomFields object.
        Dim allValues As List(Of DocumentCustomFieldsField) = _idocSyncDal.Value.GetCustomFieldInformationForDocuments(baseResults.Select(Function(item) item.DocumentId).ToList())
        For Each value In allValues
            ' A value is attached only to the result with the same DocumentId and the same
            ' FieldGroupID. Values with no such result are skipped, and duplicate matches make
            ' SingleOrDefault throw.
            Dim docResult = baseResults.SingleOrDefault(Function(item) item.DocumentId = value.DocumentId AndAlso item.FieldGroupID = value.FieldGroupId)
            If docResult IsNot Nothing Then
                ' CustomFields itself must already exist on the result; only its Fields list is
                ' created here when missing.
                If docResult.CustomFields.Fields Is Nothing Then
                    docResult.CustomFields.Fields = New List(Of DocumentCustomFieldsField)()
                End If
                docResult.CustomFields.Fields.Add(value)
            End If
        Next
    End Sub
    Private Sub _LoadFeesForExport(ByRef baseResults As List(Of DocumentExportResult))
        ' Fee rows for every exported document are fetched in one call and joined on DocumentId.
        Dim allFees As List(Of DocumentFees) = _idocSyncDal.Value.GetFeesForDocuments(baseResults.Select(Function(item) item.DocumentId).ToList())
        Dim baseResultsWithFees = (From result In baseResults
            Group Join fee In allFees On result.DocumentId Equals fee.DocumentId Into foundFees = Group
            Select result, foundFees).ToList()
        ' The copy carries everything loaded by earlier steps, including classes, leaving only
        ' NDRIN parties for a later loader.
        Dim flattenedResults = (From result In baseResultsWithFees
                                From fee In result.foundFees.DefaultIfEmpty()
                                Select New DocumentExportResult() With
            {.DocumentId = result.result.DocumentId, .DocumentNumber = result.result.DocumentNumber, .DocumentNumberPadded = result.result.DocumentNumberPadded, .Pages = result.result.Pages, .CreateDateTime = result.result.CreateDateTime, .Book = result.result.Book, .Page = result.result.Page, .VolCert = result.result.VolCert, .InstrumentName = result.result.InstrumentName, .IsRestricted = result.result.IsRestricted, .RecordDateTime = result.result.RecordDateTime, .DocumentDate = result.result.DocumentDate, .ReturnTo = result.result.ReturnTo, .ReturnAddressLine1 = result.result.ReturnAddressLine1, .ReturnAddressLine2 = result.result.ReturnAddressLine2, .ReturnCity = result.result.ReturnCity, .ReturnState = result.result.ReturnState, .ReturnZip = result.result.ReturnZip,
            .DateReturned = result.result.DateReturned,
            .ValidatedDate = result.result.ValidatedDate,
            .Notes = result.result.Notes,
            .Consideration = result.result.Consideration,
            .UCCDescription = result.result.UCCDescription,
            .FileNumber = result.result.FileNumber,
            .ReleasedBy = result.result.ReleasedBy,
            .ExpirationDate = result.result.ExpirationDate,
            .MortgageAmount = result.result.MortgageAmount,
            .InstrumentId = result.result.InstrumentId,
            .BookTypeName = result.result.BookTypeName,
            .DepartmentName = result.result.DepartmentName,
            .FieldGroupID = result.result.FieldGroupID,
            .Images = result.result.Images,
            .RelatedToDocuments = result.result.RelatedToDocuments,
            .RelatedFromDocuments = result.result.RelatedFromDocuments,
            .Parties = result.result.Parties,
            .Legals = result.result.Legals,
            .Assessors = result.result.Assessors,
            .Collaterals = result.result.Collaterals,
            .CustomFields = result.result.CustomFields,
            .Classes = result.result.Classes,
            .Fees = result.foundFees.ToList()}).ToList()
        ' Folds the rows back to one object per document, each holding its full fee list.
        baseResults = flattenedResults.DistinctBy(Function(item) item.DocumentId).ToList()
    End Sub
    Private Sub _LoadPartiesForNDRINExport(ByRef baseResults As List(Of DocumentExportResult))
        ' Parties for this export come from the public GetNDRINPartiesForExport on the document
        ' DAL, not from the sync DAL.
        Dim allParties As List(Of NDRINParty) = GetNDRINPartiesForExport(baseResults.Select(Function(result) result.DocumentId).ToList())
        Dim baseResultsWithParties = (From result In baseResults
            Group Join party In allParties On result.DocumentId Equals party.DocumentID Into foundParties = Group
            Select result, foundParties).ToList()
        ' This copy carries every collection filled before it, including fees, so it is the last
        ' loader in GetDocumentsForExport.
        Dim flattenedResults = (From result In baseResultsWithParties
                                From party In result.foundParties.DefaultIfEmpty()
                                Select New DocumentExportResult() With {
                               .DocumentId = result.result.DocumentId,
                               .DocumentNumber = result.result.DocumentNumber,
                               .DocumentNumberPadded = result.result.DocumentNumberPadded,
                               .Pages = result.result.Pages,
                               .CreateDateTime = result.result.CreateDateTime,
                               .Book = result.result.Book,
                               .Page = result.result.Page,
                               .VolCert = result.result.VolCert,
                               .InstrumentName = result.result.InstrumentName,
                               .IsRestricted = result.result.IsRestricted,
                               .RecordDateTime = result.result.RecordDateTime,
                               .DocumentDate = result.result.DocumentDate,
                               .ReturnTo = result.result.ReturnTo,
                               .ReturnAddressLine1 = result.result.ReturnAddressLine1,
                               .ReturnAddressLine2 = result.result.ReturnAddressLine2,
                               .ReturnCity = result.result.ReturnCity,
                               .ReturnState = result.result.ReturnState,
                               .ReturnZip = result.result.ReturnZip,
                               .DateReturned = result.result.DateReturned,
                               .ValidatedDate = result.result.ValidatedDate,
                               .Notes = result.result.Notes,
                               .Consideration = result.result.Consideration,
                               .UCCDescription = result.result.UCCDescription,
                               .FileNumber = result.result.FileNumber,
                               .ReleasedBy = result.result.ReleasedBy,
                               .ExpirationDate = result.result.ExpirationDate,
                               .MortgageAmount = result.result.MortgageAmount,
                               .InstrumentId = result.result.InstrumentId,
                               .BookTypeName = result.result.BookTypeName,
                               .DepartmentName = result.result.DepartmentName,
                               .FieldGroupID = result.result.FieldGroupID,
                               .Images = result.result.Images,
                               .RelatedToDocuments = result.result.RelatedToDocuments,
                               .RelatedFromDocuments = result.result.RelatedFromDocuments,
                               .Parties = result.result.Parties,
                               .Legals = result.result.Legals,
                               .Assessors = result.result.Assessors,
                               .Collaterals = result.result.Collaterals,
                               .CustomFields = result.result.CustomFields,
                               .Classes = result.result.Classes,
                               .NDRINParties = result.foundParties.ToList(),
                               .Fees = result.result.Fees}).ToList()
        ' Folds the rows back to one object per document, each holding its full NDRIN party list.
        baseResults = flattenedResults.DistinctBy(Function(item) item.DocumentId).ToList()
    End Sub
    Private Sub _LoadLegalsForExport(ByRef baseResults As List(Of DocumentExportResult))

        ' Legal rows for every exported document are fetched in one call and joined on DocumentId.
        Dim allLegals As List(Of DocumentLegal) = _idocSyncDal.Value.GetLegalsForDocuments(baseResults.Select(Function(item) item.DocumentId).ToList())
        Dim baseResultsWithLegals = (From result In baseResults
            Group Join legal In allLegals On result.DocumentId Equals legal.DocumentID Into foundLegals = Group
            Select result, foundLegals).ToList()
        ' The copy carries Images and Parties but not related documents or extended fields, so
        ' this loader runs right after the parties loader and before those.
        Dim flattenedResults = (From result In baseResultsWithLegals
                                From legal In result.foundLegals.DefaultIfEmpty()
                                Select New DocumentExportResult() With
                                {.CustomFields = result.result.CustomFields, .DocumentId = result.result.DocumentId, .DocumentNumber = result.result.DocumentNumber, .DocumentNumberPadded = result.result.DocumentNumberPadded, .Pages = result.result.Pages, .CreateDateTime = result.result.CreateDateTime, .Book = result.result.Book, .Page = result.result.Page, .VolCert = result.result.VolCert, .InstrumentName = result.result.InstrumentName, .IsRestricted = result.result.IsRestricted, .RecordDateTime = result.result.RecordDateTime, .DocumentDate = result.result.DocumentDate, .ReturnTo = result.result.ReturnTo, .ReturnAddressLine1 = result.result.ReturnAddressLine1, .ReturnAddressLine2 = result.result.ReturnAddressLine2, .ReturnCity = result.result.ReturnCity, .ReturnState = result.result.ReturnState, .ReturnZip = result.result.ReturnZip,
            .DateReturned = result.result.DateReturned,
            .ValidatedDate = result.result.ValidatedDate,
            .Notes = result.result.Notes,
            .Consideration = result.result.Consideration,
            .UCCDescription = result.result.UCCDescription,
            .FileNumber = result.result.FileNumber,
            .ReleasedBy = result.result.ReleasedBy,
            .ExpirationDate = result.result.ExpirationDate,
            .MortgageAmount = result.result.MortgageAmount,
            .InstrumentId = result.result.InstrumentId,
            .BookTypeName = result.result.BookTypeName,
            .DepartmentName = result.result.DepartmentName,
            .Images = result.result.Images,
            .FieldGroupID = result.result.FieldGroupID,
            .Parties = result.result.Parties,
            .Legals = result.foundLegals.ToList()}).ToList()
        ' Folds the rows back to one object per document, each holding its full legal list.
        baseResults = flattenedResults.DistinctBy(Function(item) item.DocumentId).ToList()
    End Sub


#End Region

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Sub AddDocumentEntity(newDocument As Entities.DocumentEntity)
        _documentDal.Value.AddDocumentEntity(newDocument)
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Sub AddDocumentInstrumentEntity(newDocumentInstrument As Entities.DocumentInstrumentEntity)
        _documentDal.Value.AddDocumentInstrumentEntity(newDocumentInstrument)
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Sub ClearReleasedByOnDocuments(documentsToClearReleasedByField As List(Of String))
        _documentDal.Value.ClearReleasedByOnDocuments(documentsToClearReleasedByField)
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FrameworkGenerated)>
    Public Sub DeleteBookType(bookTypeID As Integer)
        ' The book type row is deleted first. Instruments that referenced it then have their book
        ' type id set to null.
        _documentDal.Value.DeleteBookType(bookTypeID)
        _instrumentDal.Value.SetBookTypeIDToNullForBookType(bookTypeID)
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetAllDocumentIds() As List(Of Integer)
        Return _documentDal.Value.GetAllDocumentIds()
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetAssessorNumbersByDocumentId(criteria As AssessorNumberCriteria) As List(Of AssessorNumber)
        Return _assessorNumberDal.Value.GetAssessorNumbersByDocumentId(criteria)
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetAssessorNumberID(assessorNumber As String, documentId As Integer) As Integer
        Return _assessorNumberDal.Value.GetAssessorNumberID(assessorNumber, documentId)
    End Function

    Public Function GetBookLabel() As String
        Dim optionCriteria As New OptionCriteria With {.OptionKey = "book_label"}
        Dim bookLabel = _optionsDal.Value.GetOptionValue(optionCriteria)
        ' A blank or whitespace option falls back to "Book".
        If String.IsNullOrWhiteSpace(bookLabel) Then bookLabel = "Book"
        Return bookLabel
    End Function

    Public Function GetBookTypeComboBoxItems(criteria As BookTypeCriteria) As List(Of StandardComboBoxItem)
        Dim bookTypeComboBoxItems As List(Of StandardComboBoxItem) = _bookTypeDal.Value.GetBookTypeComboBoxItems()
        ' The optional extra item has value 0 and is placed ahead of the stored book types.
        If criteria.IncludeAdditionalItemFirst Then
            bookTypeComboBoxItems.Insert(0, New StandardComboBoxItem(0, criteria.AdditionalFirstItemText))
        End If
        Return bookTypeComboBoxItems
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetBookType(bookTypeID As Integer) As BookType
        Return _bookTypeDal.Value.GetBookType(bookTypeID)
    End Function

    Public Function GetBookTypeAutoRollInfo(currentBookNumber As String, currentPageNumber As String, nextAvailablePage As Integer, autoRoll As Boolean, allowOverage As Boolean, maxPages As Integer, pages As Integer, incrementType As IncrementTypes) As AutoRollInfo
        Dim returnInfo As New AutoRollInfo
        Dim maxPagesMeetOrExceeded As Boolean = False
        Dim maxPagesExceeded As Boolean = False
        ' A non-numeric page number leaves both flags False, so the book never rolls for that
        ' page.
        If IsNumeric(currentPageNumber) Then
            ' The single-page check compares the current page itself: with maxPages 100, page 100
            ' meets the limit and page 101 exceeds it. CDbl keeps any fraction in the page text.
            maxPagesMeetOrExceeded = CDbl(currentPageNumber) >= maxPages
            maxPagesExceeded = CDbl(currentPageNumber) > maxPages
            'add in the page count to check to see if the book rolls
            If pages > 1 AndAlso incrementType = IncrementTypes.Stamp Then
                maxPagesMeetOrExceeded = CInt(currentPageNumber) + pages - 1 >= maxPages
                maxPagesExceeded = CInt(currentPageNumber) + pages - 1 > maxPages
            End If
        End If
        ' The defaults describe no roll: the next page and book number are unchanged, and the
        ' document keeps its given book and page. A non-numeric book number becomes 0.
        returnInfo.BookTypeNextAvailablePage = nextAvailablePage
        returnInfo.BookTypeNextBookNumber = If(IsNumeric(currentBookNumber), CInt(currentBookNumber), 0)
        returnInfo.DocumentBookNumber = currentBookNumber
        returnInfo.DocumentPageNumber = currentPageNumber
        If IsNumeric(currentBookNumber) Then
            ' Rolling needs autoRoll, a numeric book number and the limit met. Exceeding the limit
            ' implies meeting it, so the meet flag alone decides the OrElse.
            If autoRoll AndAlso (maxPagesMeetOrExceeded OrElse maxPagesExceeded) Then
                ' With overage allowed, the document keeps its book and page even when it runs
                ' past the limit, and the book type starts its next book at page 1.
                If allowOverage Then
                    returnInfo.BookTypeNextBookNumber = CInt(currentBookNumber) + 1
                    returnInfo.BookTypeNextAvailablePage = 1
                    returnInfo.BookNumberRolled = True
                Else
                    ' Without overage, a document that would run past the limit moves to page 1 of
                    ' the next book. A stamped document then occupies pages 1 through pages, so
                    ' the next free page is pages + 1; a 5-page document gives 6.
                    If maxPagesExceeded Then
                        returnInfo.BookTypeNextBookNumber = CInt(currentBookNumber) + 1
                        If incrementType = IncrementTypes.Stamp Then
                            returnInfo.BookTypeNextAvailablePage = pages + 1
                        Else
                            returnInfo.BookTypeNextAvailablePage = 1
                        End If
                        returnInfo.BookNumberRolled = True
                        returnInfo.DocumentBookNumber = returnInfo.BookTypeNextBookNumber.ToString()
                        returnInfo.DocumentPageNumber = "1"
                    Else
                        ' A document that ends exactly on the limit stays in the current book, and
                        ' only the book type rolls to page 1 of the next book.
                        returnInfo.BookTypeNextBookNumber = CInt(currentBookNumber) + 1
                        returnInfo.BookTypeNextAvailablePage = 1
                        returnInfo.BookNumberRolled = True
                    End If
                End If

            End If
        End If
        Return returnInfo
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetBookTypesList() As List(Of BookTypeListItem)
        Return _bookTypeDal.Value.GetBookTypesList()
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetCustomFieldInformationByDocumentId(documentIds As List(Of Integer)) As List(Of CustomFieldResult)
        ' A CustomFieldsDal is built on each call instead of being held lazily.
        Dim customFieldsDal = If(String.IsNullOrWhiteSpace(_connectionString), New CustomFieldsDal, New CustomFieldsDal(_connectionString))
        Return customFieldsDal.GetCustomFieldInformationByDocumentId(documentIds)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDepartmentID(documentId As Integer) As Integer
        Return _documentDal.Value.GetDepartmentID(documentId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentClasses(documentId As Integer) As List(Of POCO.DocumentClass)
        'Multiple Classes can get returned for a document
        ' We need to return here as a list of Document Class not just one.
        Dim documentIDs As New List(Of Integer)
        documentIDs.Add(documentId)
        ' Wraps the single id in a list because the DAL looks up classes for many documents at
        ' once. All classes for the document come back.
        Return _documentClassDal.Value.GetClassesByDocumentId(documentIDs)
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentEntity(documentId As Integer, includeDocInstruments As Boolean, includeLegals As Boolean, includeImages As Boolean, includeParties As Boolean) As Entities.DocumentEntity
        Return _documentDal.Value.GetDocumentEntity(documentId, includeDocInstruments, includeLegals, includeImages, includeParties)
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentEntityByNumber(documentNumber As String, departmentFilter As Integer?, includeDocInstruments As Boolean) As Entities.DocumentEntity
        Return _documentDal.Value.GetDocumentEntityByNumber(documentNumber, departmentFilter, includeDocInstruments)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentIDForEPackageAndSequence(packageNumber As String, documentSequence As Integer, eVendorID As Integer) As Long
        ' The package is resolved from its number and vendor first. That package id, together with
        ' the sequence, then selects the document.
        Dim eRecordingDal As ERecordingDal = If(String.IsNullOrWhiteSpace(_connectionString), New ERecordingDal, New ERecordingDal(_connectionString))
        Dim ePackageID As Long = eRecordingDal.GetEPackageIDFromNumberAndVendor(packageNumber, eVendorID)
        Return _documentDal.Value.GetDocumentIDForEPackageAndSequence(ePackageID, documentSequence)

    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentIdsWithNumbers(criteria As DocumentSearchCriteria(Of MinimalDocumentSearchResult)) As List(Of DocumentIDWithNumber)
        Return _documentDal.Value.GetDocumentIdsWithNumbers(criteria)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentIdByNumber(documentNumber As String) As Long
        Return _documentDal.Value.GetDocumentIdByNumber(documentNumber)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentIdByNumberAndDepartment(documentNumber As String, departmentID As Integer) As Long
        Return _documentDal.Value.GetDocumentIdByNumberAndDepartment(documentNumber, departmentID)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentNumberForDocumentID(documentId As Integer) As String
        Return _documentDal.Value.GetDocumentNumberForDocumentID(documentId)
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetReturnMethods() As List(Of DocumentReturnMethod)
        Return _documentDal.Value.GetReturnMethods()
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetSources() As List(Of DocumentSource)

        Return _documentDal.Value.GetSources()
    End Function

    Public Function GetSourcesForSelection(includeBlankFirstItem As Boolean) As List(Of StandardComboBoxItem)
        Dim sourcesForSelection As List(Of StandardComboBoxItem) = _documentDal.Value.GetSourcesForSelection()
        ' The blank item has value 0 and empty text.
        If includeBlankFirstItem Then sourcesForSelection.Insert(0, New StandardComboBoxItem(0, String.Empty))
        Return sourcesForSelection
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetEarliestDocumentRecordedDate() As Date

        Return _documentDal.Value.GetEarliestDocumentRecordedDate()

    End Function

    Public Function GetPageLabel() As String
        Dim optionCriteria As New OptionCriteria With {.OptionKey = "page_label"}
        Dim pageLabel = _optionsDal.Value.GetOptionValue(optionCriteria)
        ' A blank or whitespace option falls back to "Page".
        If String.IsNullOrWhiteSpace(pageLabel) Then pageLabel = "Page"
        Return pageLabel
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetRecordingYearsForSelection() As List(Of StandardComboBoxItem)
        Return _documentDal.Value.GetRecordingYearsForSelection()
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetPreviousDocumentIdByDocumentNumber(criteria As PreviousDocumentCriteria) As Integer
        Return _documentDal.Value.GetPreviousDocumentIdByDocumentNumber(criteria)
    End Function


    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentIdNumberRecordDateForDepartment(departmentId As Integer) As List(Of DocumentIdNumberRecordDate)
        Return _documentDal.Value.GetDocumentIdNumberRecordDateForDepartment(departmentId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function DoDocumentsContainOnlyPrivateImages(documentIds As List(Of Integer)) As Boolean
        Return _documentDal.Value.DoDocumentsContainOnlyPrivateImages(documentIds)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function DoesDocumentExist(documentId As Integer) As Boolean
        Return _documentDal.Value.DoesDocumentExist(documentId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function DoesDocumentExist(docNumber As String, book As String, page As String, volCert As String) As Boolean
        Return _documentDal.Value.DoesDocumentExist(docNumber, book, page, volCert)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function DoesDocumentExist(docNumber As String, departmentId As Integer) As Boolean
        Return _documentDal.Value.DoesDocumentExist(docNumber, departmentId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetPagesInDocument(docNumber As String, departmentId As Integer) As Integer
        Return _documentDal.Value.GetPagesInDocument(docNumber, departmentId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocument(docNumber As String, departmentId As Integer) As Entities.DocumentEntity
        Return _documentDal.Value.GetDocument(docNumber, departmentId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function DoDocumentsContainAnyPrivateImages(documentIds As List(Of Integer)) As Boolean
        Return _documentDal.Value.DoDocumentsContainAnyPrivateImages(documentIds)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FileServices)>
    Public Function GetDocumentsForAPISearch(xmlSearchCriteria As String, includeImages As Boolean, username As String) As DocumentAPISearchResult
        ' Parse out search criteria from XML
        Dim searchCriteria As DocumentSearchCriteria(Of DocumentAPISearchResultItem) = Nothing
        ' Filters come from the XML first. Everything set on the criteria after this line comes
        ' from the user's permissions and departments, not from the request.
        searchCriteria = _BuildCriteriaFromXMLSearchCriteria(xmlSearchCriteria, searchCriteria)
        ' Each permission is checked by its key for the named user. These flags drive both what
        ' the DAL returns and which images are filled in.
        Dim authorizedToViewNonValidatedImages As Boolean = _userDal.Value.IsUserAuthorized(username, "view_nonvalidated_images")
        Dim authorizedToViewNonValidatedDocuments As Boolean = _userDal.Value.IsUserAuthorized(username, "view_nonvalidated")
        Dim authorizedToViewPrivateImages As Boolean = _userDal.Value.IsUserAuthorized(username, "img_view_private")
        Dim authorizedToViewRestricted = _userDal.Value.IsUserAuthorized(username, "view_res")
        ' The user's departments become the department filter below.
        Dim departmentIds As List(Of Integer) = _userDal.Value.GetUserDepartments(username)
        ' The cap is applied before the XML limit is read, so a missing or larger limit leaves
        ' 500.
        searchCriteria.MaxRecords = max_api_results
        ' Accepts either an xmlSearchRequest root holding a query or a bare query root. If neither
        ' is present, xelement stays Nothing and reading its attributes throws; more than one
        ' query makes SingleOrDefault throw.
        Dim xelement As XElement = XDocument.Parse(xmlSearchCriteria).Elements("xmlSearchRequest").Elements("query").SingleOrDefault
        ' If no xmlSearchRequest wrapper - legacy query format - try starting at the query element
        If xelement Is Nothing Then
            xelement = XDocument.Parse(xmlSearchCriteria).Elements("query").SingleOrDefault
        End If
        Dim resultsLimitAttribute As XAttribute = xelement.Attributes("resultsLimit").SingleOrDefault
        Dim limit As Integer
        ' A numeric resultsLimit that is within the cap replaces 500: 200 gives 200, while 900 is
        ' ignored and 500 stays.
        If resultsLimitAttribute IsNot Nothing AndAlso IsNumeric(resultsLimitAttribute.Value) Then
            limit = CInt(resultsLimitAttribute.Value)
        Else
            limit = max_api_results
        End If
        If Not (limit > max_api_results) Then searchCriteria.MaxRecords = limit
        searchCriteria.ShowNonValidatedDocuments = authorizedToViewNonValidatedDocuments
        searchCriteria.ShowNonValidatedImages = authorizedToViewNonValidatedImages
        searchCriteria.ShowPrivateImages = authorizedToViewPrivateImages
        searchCriteria.ShowRestrictedDocuments = authorizedToViewRestricted
        searchCriteria.DepartmentFilters = departmentIds
        ' Together with DepartmentFilters, this restricts results to the user's departments.
        searchCriteria.FilterByCurrentUserDepartments = True
        Dim doccumentResults As DocumentAPISearchResult = _documentDal.Value.GetDocumentsForAPISearch(searchCriteria)


        ' ToList copies the document sequence before the loop sets each document's attachments.
        For Each doc As Document.documentSetDocument In doccumentResults.DocumentSet.Document.ToList()
            ' Only rows with a numeric documentid get attachments. Other rows are returned without
            ' them.
            If IsNumeric(doc.documentid) Then
                ' A document absent from ValidatedDocumentIds counts as not validated, so its
                ' images need the non-validated-images permission.
                Dim documentIsFullyVerified As Boolean = doccumentResults.ValidatedDocumentIds.Contains(CInt(doc.documentid))
                ' Each document id may appear at most once in DocumentCreateDates, or
                ' SingleOrDefault throws.
                Dim createDate As DateTime = doccumentResults.DocumentCreateDates.SingleOrDefault(Function(document) document.Item1 = CInt(doc.documentid)).Item2
                ' The permissions passed are the criteria flags set above, so the DAL filtering
                ' and the image filtering follow the same rules.
                doc.attachments =
                    _LoadDocumentAPIImages(CInt(doc.documentid), createDate, includeImages, searchCriteria.ShowPrivateImages, searchCriteria.ShowNonValidatedImages, documentIsFullyVerified)
            End If
        Next
        Return doccumentResults
    End Function

    Public Function GetDocumentsForDocumentGrids(criteria As DocumentSearchCriteria(Of DocumentsGridDocumentQueryableItem)) As List(Of DocumentsGridDocument)
        ' Department narrowing applies only when the caller asked for it and supplied a user id.
        ' And, not AndAlso, evaluates both operands every time.
        If criteria.FilterByCurrentUserDepartments And criteria.UserId <> 0 Then
            Dim userDepartmentIds = _userDal.Value.GetUserDepartments(criteria.UserId)
            ' if we have some departments then check what he has selected. If somethings selected then filter with whats selected otherwise with all his departments.
            If criteria.DepartmentFilters.Count > 0 Then
                ' Keeps only the selected departments the user belongs to. With user departments
                ' 1, 2 and 3 and a selection of 2 and 5, only 2 remains.
                Dim tempList = criteria.DepartmentFilters.Where(Function(dept) userDepartmentIds.Contains(dept)).ToList()
                criteria.DepartmentFilters = tempList
            Else
                ' With nothing selected, all of the user's departments are added to the criteria's
                ' own list.
                criteria.DepartmentFilters.AddRange(userDepartmentIds)
            End If

        Else
            ' Without a user id the departments selected, if any, filter as they are.
            criteria.FilterByCurrentUserDepartments = False
        End If
        Return _documentDal.Value.GetDocumentsForDocumentGrids(criteria)
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentForExtract(documentId As Integer) As DocumentExtract
        Return _documentDal.Value.GetDocumentForExtract(documentId)
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentIds(criteria As GetDocumentIdsCriteria) As List(Of Integer)
        Return _documentDal.Value.GetDocumentIds(criteria)
    End Function

    Public Function GetDocumentsForExport(criteria As DocumentExportCriteria) As List(Of DocumentExportResult)
        ' Base rows come from the DAL, and the steps below add data in a fixed order. The order
        ' matters because most loaders replace baseResults with new objects that copy only what
        ' earlier steps filled.
        Dim baseResults As List(Of DocumentExportResult) = _documentDal.Value.GetDocumentsForExport(criteria)
        If criteria.IncludeParties Then
            ' Parties load first because this copy keeps only base fields and Images; anything
            ' loaded before it would be lost.
            _LoadPartiesForExport(baseResults)
        End If
        If criteria.IncludeLegals Then
            ' Legals load next; this copy keeps the parties.
            _LoadLegalsForExport(baseResults)
        End If
        If criteria.IncludeRelatedDocumentImages OrElse criteria.IncludeRelatedDocuments Then
            ' Related documents are attached to the current objects in place. Either flag triggers
            ' the load, but images are attached only when IncludeRelatedDocumentImages is set.
            _LoadRelatedDocumentsForExport(baseResults, criteria.IncludeRelatedDocumentImages, criteria.IncludePrivateImages)
        End If
        If criteria.IncludeExtendedFields Then
            ' Extended fields load in this order: assessors, collaterals, custom fields in place,
            ' classes, then fees. Each copy carries what the previous steps set.
            _LoadAssessorNumbersForExport(baseResults)
            _LoadCollateralInformationForExport(baseResults)
            _LoadCustomFieldsFor(baseResults)
            _LoadClassesForExport(baseResults)
            _LoadFeesForExport(baseResults)
        End If
        If criteria.IsForNDRINExport Then
            ' NDRIN parties load last because that copy carries every earlier collection.
            _LoadPartiesForNDRINExport(baseResults)
        End If
        Return baseResults
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentsRecordedCount(criteria As DocumentsRecordedCriteria) As Integer
        Return _documentDal.Value.GetDocumentsRecordedCount(criteria)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetPrimaryDocumentInstrumentEntity(documentId As Integer, includeInstrumentEntity As Boolean) As Entities.DocumentInstrumentEntity
        Return _documentDal.Value.GetPrimaryDocumentInstrumentEntity(documentId, includeInstrumentEntity)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetRecordingVolumeBySourceChartData(criteria As RecordingVolumeBySourceCriteria) As List(Of RecordingVolumeBySourceDataPoint)
        'Create a data point for when there is a source but no points for that source
        Dim initialResults As List(Of RecordingVolumeBySourceDataPoint) = _documentDal.Value.GetRecordingVolumeBySourceChartData(criteria)
        ' Sources and days are gathered from the data, then every day-source pair without a point
        ' gets a zero point, so each series has a value on every day present. Days D1 and D2 with
        ' sources A and B, and points only for D1-A and D2-B, gain D1-B and D2-A at zero.
        Dim sources As List(Of String) = initialResults.Select(Function(item) item.Source).Distinct().ToList()
        Dim days As List(Of Date) = initialResults.Select(Function(item) item.Argument).Distinct().ToList()
        For Each day As Date In days
            For Each source In sources
                Dim relevantPoint As RecordingVolumeBySourceDataPoint =
                        initialResults.SingleOrDefault(
                            Function(point) point.Argument = day AndAlso point.Source.Equals(source, StringComparison.OrdinalIgnoreCase))
                If relevantPoint Is Nothing Then
                    Dim newPoint As RecordingVolumeBySourceDataPoint = New RecordingVolumeBySourceDataPoint()
                    newPoint.Argument = day
                    newPoint.Source = source
                    newPoint.Value = 0
                    ' New points are appended to the end of the list; nothing here sorts them.
                    initialResults.Add(newPoint)
                End If
            Next
        Next
        Return initialResults
    End Function

    Public Function GetDocumentImagesForDocuments(criteria As GetDocumentImagesCriteria) As List(Of DocumentImage)
        ' A caller-supplied resource path wins. Otherwise resource_path is read from options and
        ' stored on the criteria object, where the caller can see it afterwards.
        If String.IsNullOrWhiteSpace(criteria.ResourcePath) Then
            criteria.ResourcePath = _optionsDal.Value.GetOptionValue(New OptionCriteria() With {.OptionKey = "resource_path"})
        End If
        Dim baseResult = _documentDal.Value.GetDocumentImagesForDocuments(criteria)
        ' Rows whose files are missing are dropped, and the remaining rows get their sizes in
        ' bytes.
        _SetFileBytesAndRemoveInvalidFiles(baseResult)
        Return baseResult
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetSourceName(sourceId As Integer) As String
        Return _documentDal.Value.GetSourceName(sourceId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetTotalImageCountForDocuments(documentIds As List(Of Integer), includePrivateImages As Boolean) As Integer
        Return _documentDal.Value.GetTotalImageCountForDocuments(documentIds, includePrivateImages)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetUCCDescription(documentId As Integer) As String
        Return _documentDal.Value.GetUCCDescription(documentId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentNotes(documentId As Integer) As String
        Return _documentDal.Value.GetDocumentNotes(documentId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetReturnMethodName(returnMethodId As Integer) As String
        Return _documentDal.Value.GetReturnMethodName(returnMethodId)
    End Function
    Public Function GetReturnMethodsForSelection(criteria As ReturnMethodCriteria) As List(Of StandardComboBoxItem)
        Dim returnMethodsForSelection As List(Of StandardComboBoxItem) = _documentDal.Value.GetReturnMethodsForSelection(
            criteria.SourceFilter)
        ' The custom first item has value 0 and is placed ahead of the stored methods.
        If criteria.AddCustomFirstItem Then returnMethodsForSelection.Insert(0, New StandardComboBoxItem(0, criteria.CustomFirstItemText))
        Return returnMethodsForSelection
    End Function

    Public Function GetVolCertLabel() As String
        Dim optionCriteria As New OptionCriteria With {.OptionKey = "volcert_display"}
        Dim volCertLabel = _optionsDal.Value.GetOptionValue(optionCriteria)
        ' A blank or whitespace option falls back to "VolCert".
        If String.IsNullOrWhiteSpace(volCertLabel) Then volCertLabel = "VolCert"
        Return volCertLabel
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function IsDocumentAssociatedWithReceipt(documentId As Integer) As String
        Return CStr(_documentDal.Value.IsDocumentAssociatedWithReceipt(documentId))
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function IsDocumentNumberInUseForDepartment(documentNumberToCheck As String, departmentId As Integer) As Boolean
        Return _documentDal.Value.IsDocumentNumberInUseForDepartment(documentNumberToCheck, departmentId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function IsPT55SequenceNumberUsed(sequenceNumber As String, docIDToIgnore As Integer) As Boolean
        Return _documentDal.Value.IsPT55SequenceNumberUsed(sequenceNumber, docIDToIgnore)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function IsDocumentInPublicPrintQueue(documentId As Integer) As Boolean
        Return _documentDal.Value.IsDocumentInPublicPrintQueue(documentId)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function IsAnyReceiptDocumentInPublicPrintQueue(receiptId As Integer) As Boolean
        Return _documentDal.Value.IsAnyReceiptDocumentInPublicPrintQueue(receiptId)
    End Function
    Public Function IsDocumentFlaggedForIDoc(documentId As Integer) As Boolean
        ' Loads the document with its instruments only; legals, images and parties are not
        ' requested.
        Dim documentEntity = _documentDal.Value.GetDocumentEntity(documentId, True, False, False, False)
        Dim isInstrumentFlagged As Boolean
        If documentEntity.DocumentInstruments.Count > 0 Then
            ' Only the primary instrument is checked. If the document has instruments but none is
            ' marked primary, FirstOrDefault gives Nothing and reading InstrumentId throws.
            isInstrumentFlagged = _instrumentDal.Value.IsInstrumentFlaggedForIDoc(documentEntity.DocumentInstruments.FirstOrDefault(Function(item) item.IsPrimary).InstrumentId)
        End If
        Dim isDepartmentFlagged As Boolean
        ' The department is consulted only when the instrument is flagged, and a document without
        ' a department is never flagged.
        If isInstrumentFlagged AndAlso documentEntity.DepartmentId.HasValue Then
            isDepartmentFlagged = _departmentDal.Value.IsDepartmentFlaggedForIDoc(documentEntity.DepartmentId.Value)
        End If
        ' Equivalent to the instrument being flagged and the department being flagged.
        Return If(isInstrumentFlagged, isDepartmentFlagged, False)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetDocumentsByDateDepartment(recordDateStart As Date?, recordDateEnd As Date?, departments As List(Of Integer)) As List(Of DocumentDatesAndDepartment)
        Return _documentDal.Value.GetDocumentsByDateDepartment(recordDateStart, recordDateEnd, departments)
    End Function
    Public Function SaveBookType(bookType As BookType, doValidation As Boolean, bookLabel As String) As List(Of ValidationItem)

        Dim validationItems As List(Of ValidationItem) = New List(Of ValidationItem)()
        ' With doValidation False, the save proceeds with no checks at all.
        If doValidation Then
            validationItems = _ValidateBookType(bookType, bookLabel)
        End If
        If Not validationItems.Any Then
            ' BookTypeID 0 means a new book type. The id returned by AddBookType is stored back on
            ' the object so the instrument sync below uses it.
            If bookType.BookTypeID = 0 Then
                bookType.BookTypeID = _documentDal.Value.AddBookType(bookType)
            Else
                _documentDal.Value.UpdateBookType(bookType)
            End If
            ' Instrument links are synced as a difference. Current instruments 1, 2 and 3 with
            ' requested 2 and 4 clear 1 and 3, set 4, and leave 2 alone.
            Dim instrumentsToProcess As List(Of Integer) = bookType.AssociatedInstruments.Select(Function(item) item.InstrumentId).ToList()
            Dim currentInstruments As List(Of Integer) = _instrumentDal.Value.GetInstrumentIDsAssciatedToBookType(bookType.BookTypeID)
            Dim deletedInstruments As List(Of Integer) = currentInstruments.Where(Function(id) Not instrumentsToProcess.Contains(id)).ToList()
            Dim addedInstruments As List(Of Integer) = instrumentsToProcess.Where(Function(id) Not currentInstruments.Contains(id)).ToList()
            For Each removedInstrumentId As Integer In deletedInstruments
                _instrumentDal.Value.ClearBookTypeID(removedInstrumentId)
            Next
            For Each addedInstrumentId As Integer In addedInstruments
                _instrumentDal.Value.UpdateBookTypeID(addedInstrumentId, bookType.BookTypeID)
            Next
        End If
        ' An empty list means the save happened; any item means nothing was written.
        Return validationItems
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function TruncateDocumentDataWithChildren() As String
        Return _documentDal.Value.TruncateDocumentDataWithChildren()
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function HasAnyAutoBook() As Boolean
        Return _bookTypeDal.Value.HasAnyAutoBook()
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Sub UpdateDocumentReturnToSelectionName(documentId As Long, returnToSelectionName As String)
        _documentDal.Value.UpdateDocumentReturnToSelectionName(documentId, returnToSelectionName)
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Sub UpdateFileNumber(documentId As Integer, fileNumber As String)
        _documentDal.Value.UpdateFileNumber(documentId, fileNumber)
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Sub UpdateLastModifiedDateToNow(documentId As Integer)
        _documentDal.Value.UpdateLastModifiedDateToNow(documentId)
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Sub UpdateSourcesAndReturnMethods(documentSources As List(Of DocumentSource), documentReturnMethods As List(Of DocumentReturnMethod))
        ' All source-return-method links are cleared first. Return methods are saved next so new
        ' ones get their stored ids, and sources last, which re-adds every link from
        ' AllowedReturnTypes. Any other order would write links with unsaved ids or leave them
        ' deleted.
        _documentDal.Value.ClearSourceReturnMethods()
        _UpdateReturnMethods(documentSources, documentReturnMethods)
        _UpdateSources(documentSources)
    End Sub
    Public Function ValidateDocumentSource(source As DocumentSource) As List(Of ValidationItem)
        Dim returnValidationItems As List(Of ValidationItem) = New List(Of ValidationItem)()
        ' The stored name for this id is fetched so the comparison below can tell whether the
        ' source was renamed.
        Dim sourceName As String = _documentDal.Value.GetSourceName(source.SourceID)
        Dim isDocumentSourceNameUsed As Boolean = _documentDal.Value.IsDocumentSourceNameUsed(source.SourceName, source.SourceID)
        If String.IsNullOrWhiteSpace(source.SourceName) Then returnValidationItems.Add(New ValidationItem("Source name is required. Please enter a name.", ErrorSeverity.Critical, ValidationTypes.Saving))
        If isDocumentSourceNameUsed Then returnValidationItems.Add(New ValidationItem("There is already a source with the name entered, please enter a different name.", ErrorSeverity.Critical, ValidationTypes.Saving))
        ' A rename is any difference in the name, ignoring case. Only on a rename are the
        ' customers that default to this source counted.
        If Not source.SourceName.Equals(sourceName, StringComparison.OrdinalIgnoreCase) Then
            Dim customerDal As CustomerDal = If(String.IsNullOrWhiteSpace(_connectionString), New CustomerDal, New CustomerDal(_connectionString))
            Dim numberOfUsers As Integer = customerDal.GetNumberOfCustomersUsingSourceAsDefault(source.SourceID)
            If numberOfUsers > 0 Then
                ' For one customer the message reads "associated with 1 customer" and "for this
                ' customer". For three it reads "3 customers" and "for these customers".
                Dim warningMessage As String = String.Format("This Source Type is associated with {0} {1}. Are you sure you want to change the default for {2} {3}?", numberOfUsers, If(numberOfUsers = 1, "customer", "customers"), If(numberOfUsers = 1, "this", "these"), If(numberOfUsers = 1, "customer", "customers"))
                returnValidationItems.Add(New ValidationItem(warningMessage, ErrorSeverity.Warning, ValidationTypes.Saving))
            End If
        End If
        Return returnValidationItems
    End Function

    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Sub UpdateSVQSourceFromParentDocument(ByVal parentDocumentID As Integer, ByVal svqDocumentNumber As String)
        _documentDal.Value.UpdateSVQSourceFromParentDocument(parentDocumentID, svqDocumentNumber)
    End Sub

    Public Function ValidateDocumentReturnMethod(returnMethod As DocumentReturnMethod) As List(Of ValidationItem)
        Dim returnValidationItems As List(Of ValidationItem) = New List(Of ValidationItem)()
        Dim returnMethodName As String = _documentDal.Value.GetReturnMethodName(returnMethod.ReturnMethodID)
        ' The name clash check gets the method's own id along with the name.
        Dim isDocumentReturnMethodNameUsed As Boolean = _documentDal.Value.IsDocumentReturnMethodNameUsed(returnMethod.ReturnMethodName, returnMethod.ReturnMethodID)
        If String.IsNullOrWhiteSpace(returnMethod.ReturnMethodName) Then returnValidationItems.Add(
            New ValidationItem("Return Method name is required. Please enter a name.", ErrorSeverity.Critical, ValidationTypes.Saving))
        If isDocumentReturnMethodNameUsed Then returnValidationItems.Add(
            New ValidationItem("There is already a Return Method with the name entered, please enter a different name.", ErrorSeverity.Critical, ValidationTypes.Saving))
        ' Uses the same rename rule as ValidateDocumentSource, counting customers whose default
        ' return method is this one.
        If Not returnMethod.ReturnMethodName.Equals(returnMethodName, StringComparison.OrdinalIgnoreCase) Then
            Dim customerDal As CustomerDal = If(String.IsNullOrWhiteSpace(_connectionString), New CustomerDal, New CustomerDal(_connectionString))
            Dim numberOfUsers As Integer = customerDal.GetNumberOfCustomersUsingReturnMethodAsDefault(returnMethod.ReturnMethodID)
            If numberOfUsers > 0 Then
                Dim warningMessage As String = String.Format("This Return Method is associated with {0} {1}. Are you sure you want to change the default for {2} {3}?", numberOfUsers, If(numberOfUsers = 1, "customer", "customers"), If(numberOfUsers = 1, "this", "these"), If(numberOfUsers = 1, "customer", "customers"))
                returnValidationItems.Add(New ValidationItem(warningMessage, ErrorSeverity.Warning, ValidationTypes.Saving))
            End If
        End If
        Return returnValidationItems
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Sub RemoveDocument(documentId As Integer)
        _documentDal.Value.RemoveDocument(documentId)
    End Sub
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function ResetModifiedDate(criteria As DocumentResyncCriteria) As DocumentResyncResult
        Return _documentDal.Value.ResetModifiedDate(criteria)
    End Function
    <Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleProxy)>
    Public Function GetNDRINPartiesForExport(documentIds As List(Of Integer)) As List(Of NDRINParty)
        Return _documentDal.Value.GetNDRINPartiesForExport(documentIds)
    End Function
End Class
