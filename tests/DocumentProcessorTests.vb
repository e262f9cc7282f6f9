Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Xml.Serialization
Imports DocuProCommon.Criteria
Imports DocuProCommon.DocumentAPI
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports Processors
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The jobs of DocumentProcessor on an in-memory store of its own, through the processor as the program calls it.
''' </summary>
Public Class DocumentProcessorTests

    ''' <summary>
    ''' Exercises DocumentProcessor against a test store that every fact shares through one
    ''' connection string. The shared constructor empties the temp resource folder, creates the
    ''' store and records resource_path, so any image lookup the processor makes resolves under that
    ''' folder. Helpers seed rows through TestStore, or through DocumentDal the way the application
    ''' saves a document, and write real TIFF pages where a test reads pixels back. Each fact builds
    ''' its own processor and keeps to its own department ids, document numbers and names, so rows
    ''' left by other facts do not change its asserts. Results are checked through processor reads
    ''' and by rereading entities in a fresh DocuProDataContext.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DocumentProcessorTests"
    ''' <summary>
    ''' Folder that the resource_path option points at. It is under the temp path so each run can
    ''' delete it and start with no image files.
    ''' </summary>
    Private Shared ReadOnly _resourcePath As String = Path.Combine(Path.GetTempPath(), "DocumentProcessorTests")

    ''' <summary>
    ''' Runs once, before the class is first used, so the store and the option row exist before any
    ''' fact or helper writes through ConnectionString.
    ''' </summary>
    Shared Sub New()
        ' Deleting first means page files written by an earlier run cannot be found by the image
        ' and API tests.
        If Directory.Exists(_resourcePath) Then Directory.Delete(_resourcePath, True)
        ' The store must exist before the option row below is added, because _Add writes through
        ' the same connection string.
        TestStore.Create(New DocuProDataContext(ConnectionString))
        ' Both the DAL's image path and the API search's image path are built from this option, as
        ' the ImagesListedOnlyWhenTheirFileIsThere comment notes.
        _Add(New OptionEntity With {.OptionKey = "resource_path", .OptionValue = _resourcePath})
    End Sub

    ''' <summary>A document of the department with a primary instrument, saved the way the wizard saves one.</summary>
    Private Shared Function _AddDocument(number As String, departmentId As Integer, Optional recorded As Date? = Nothing, Optional instrumentId As Integer? = Nothing,
                                         Optional source As String = Nothing, Optional validated As Boolean = True) As DocumentEntity
        ' ValidatedDate is null only when validated is False. CType(Nothing, Date?) is needed
        ' because If(validated, someDate, Nothing) would infer Date and give Date.MinValue instead
        ' of null.
        Dim document As New DocumentEntity With {.DocumentNumber = number, .DocumentNumberPadded = number, .DepartmentId = departmentId, .ReturnToSelectionName = "",
            .DateRecorded = recorded, .CreateDateTime = New Date(2026, 1, 2), .Pages = 1, .Source = source, .ValidatedDate = If(validated, New Date(2026, 1, 3), CType(Nothing, Date?))}
        ' Always exactly one primary instrument, with a fixed book and page; instrumentId may stay
        ' null when a test does not care about the instrument.
        document.DocumentInstruments.Add(New DocumentInstrumentEntity With {.IsPrimary = True, .Book = "B1", .Page = "P1", .InstrumentId = instrumentId})
        ' Saving through DocumentDal with an event log entry fills document.DocumentId, which the
        ' callers read from the returned entity. The Call keyword lets the statement start with
        ' New.
        Call New DocumentDal(ConnectionString).AddDocumentEntityWithRelatedEntities(document, New EventLogEntity With {.Title = "Document Created", .ItemType = ItemTypes.Document})
        Return document
    End Function

    ''' <summary>
    ''' Takes the first item TestStore.Add returns; callers read generated keys such as InstrumentId
    ''' or UserId from it.
    ''' </summary>
    Private Shared Function _Add(Of T As Class)(entity As T) As T
        Return TestStore.Add(ConnectionString, entity)(0)
    End Function

    ''' <summary>A white TIFF page with a black top-left quarter under resource_path\images\relativePath.</summary>
    Private Shared Sub _WritePage(relativePath As String, fileName As String)
        ' Lower-case "images", the folder the API search reads pages from.
        Dim folder = Path.Combine(_resourcePath, "images", relativePath)
        Directory.CreateDirectory(folder)
        ' A 100 by 100 page whose 50 by 50 top-left square is black: pixel (10,10) is black and
        ' pixel (75,75) is white, which the API search test checks after the image comes back as
        ' base64.
        Using bmp As New Bitmap(100, 100)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.FillRectangle(Brushes.Black, 0, 0, 50, 50)
            End Using
            bmp.Save(Path.Combine(folder, fileName), ImageFormat.Tiff)
        End Using
    End Sub

    ''' <summary>
    ''' Book types: label lookup, validation that collects every problem, save, duplicate-name
    ''' refusal, moving the instrument link on resave, lookups, and delete unlinking instruments.
    ''' </summary>
    <Fact>
    Public Sub BookTypesValidatedSavedRelinkedAndDeleted()
        Dim processor As New DocumentProcessor(ConnectionString)
        ' After book_label is set the book label becomes "Volume" while the page label stays
        ' "Page".
        _Add(New OptionEntity With {.OptionKey = "book_label", .OptionValue = "Volume"})
        Assert.Equal({"Volume", "Page"}, {processor.GetBookLabel(), processor.GetPageLabel()})
        Dim deed = _Add(New InstrumentEntity With {.Name = "BT DEED"})
        Dim lien = _Add(New InstrumentEntity With {.Name = "BT LIEN"})

        ' Every problem is reported and nothing is saved.
        Dim blank As New BookType With {.TypeName = " ", .AutoBook = True}
        ' The five messages come back in this order, and the "Volume" passed as the label starts
        ' the name message. A TypeName of a single space counts as blank, and AutoBook without
        ' book, page and max values adds one message each.
        Assert.Equal({"Volume Type Name cannot be blank.", "AutoBook is enabled but Current Book does not have a value.", "AutoBook is enabled but Next Available Page does not have a value.",
                      "AutoBook is enabled but Max Pages does not have a value.", "Book Type has not been assigned any Instruments."},
                     processor.SaveBookType(blank, True, "Volume").Select(Function(v) v.Message).ToArray())
        ' An ID still at 0 shows nothing was saved when validation failed.
        Assert.Equal(0, blank.BookTypeID)

        Dim plats As New BookType With {.TypeName = "Plats", .AutoBook = True, .CurrentBookName = "7", .NextAvailablePage = 1, .MaxAvailablePages = 300}
        plats.AssociatedInstruments.Add(New InstrumentLite With {.InstrumentId = deed.InstrumentId})
        Assert.Empty(processor.SaveBookType(plats, True, "Volume"))
        ' A successful save writes the new id back into the BookType object.
        Assert.True(plats.BookTypeID > 0)
        ' Same name and same instruments as the saved Plats; a single Critical message refuses it.
        Dim duplicate As New BookType With {.TypeName = "Plats", .AssociatedInstruments = plats.AssociatedInstruments}
        Assert.Equal(ErrorSeverity.Critical, processor.SaveBookType(duplicate, True, "Volume").Single().Severity)

        ' Saving again moves the book type from the deed to the lien.
        plats.AssociatedInstruments = New List(Of InstrumentLite) From {New InstrumentLite With {.InstrumentId = lien.InstrumentId}}
        plats.NextAvailablePage = 5
        Assert.Empty(processor.SaveBookType(plats, True, "Volume"))
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.Null(ctx.InstrumentEntities.Find(deed.InstrumentId).BookTypeId)
            Assert.Equal(plats.BookTypeID, ctx.InstrumentEntities.Find(lien.InstrumentId).BookTypeId)
        End Using
        ' The changed NextAvailablePage of 5 was stored, not only the instrument links.
        Assert.Equal(5, processor.GetBookType(plats.BookTypeID).NextAvailablePage)
        Assert.Contains(processor.GetBookTypesList(), Function(b) b.BookTypeID = plats.BookTypeID)
        Assert.True(processor.HasAnyAutoBook())
        ' IncludeAdditionalItemFirst puts the given text ahead of the stored book types.
        Dim items = processor.GetBookTypeComboBoxItems(New BookTypeCriteria With {.IncludeAdditionalItemFirst = True, .AdditionalFirstItemText = "(all)"})
        Assert.Equal({"(all)", "Plats"}, items.Select(Function(i) i.DisplayText).ToArray())

        ' Deleting the book type also clears BookTypeId on the lien that pointed at it.
        processor.DeleteBookType(plats.BookTypeID)
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.Null(ctx.BookTypeEntities.Find(plats.BookTypeID))
            Assert.Null(ctx.InstrumentEntities.Find(lien.InstrumentId).BookTypeId)
        End Using
    End Sub

    ''' <summary>
    ''' Arguments are book, page, next page, auto-roll on, overage allowed, max pages, document
    ''' pages and increment type; each case traces document placement and the book type's next book
    ''' and page.
    ''' </summary>
    <Fact>
    Public Sub BookAndPageAutoRoll()
        Dim processor As New DocumentProcessor(ConnectionString)
        ' A 3-page stamp document from page 498 of a 500-page book fills it: the next document starts book 6.
        Dim info = processor.GetBookTypeAutoRollInfo("5", "498", 501, True, False, 500, 3, IncrementTypes.Stamp)
        Assert.Equal({"5", "498", "6", "1", "True"}, {info.DocumentBookNumber, info.DocumentPageNumber, CStr(info.BookTypeNextBookNumber), CStr(info.BookTypeNextAvailablePage), CStr(info.BookNumberRolled)})
        ' From page 499 it would run past the end: it moves to page 1 of book 6, and the next page is 4.
        info = processor.GetBookTypeAutoRollInfo("5", "499", 502, True, False, 500, 3, IncrementTypes.Stamp)
        Assert.Equal({"6", "1", "6", "4"}, {info.DocumentBookNumber, info.DocumentPageNumber, CStr(info.BookTypeNextBookNumber), CStr(info.BookTypeNextAvailablePage)})
        ' With overage the document stays in book 5.
        info = processor.GetBookTypeAutoRollInfo("5", "499", 502, True, True, 500, 3, IncrementTypes.Stamp)
        Assert.Equal({"5", "499", "6", "1"}, {info.DocumentBookNumber, info.DocumentPageNumber, CStr(info.BookTypeNextBookNumber), CStr(info.BookTypeNextAvailablePage)})
        ' No roll below the maximum, without auto-roll, or with a book that is not a number.
        Assert.False(processor.GetBookTypeAutoRollInfo("5", "10", 13, True, False, 500, 3, IncrementTypes.Stamp).BookNumberRolled)
        Assert.False(processor.GetBookTypeAutoRollInfo("5", "499", 502, False, False, 500, 3, IncrementTypes.Stamp).BookNumberRolled)
        ' Book "A" is not a number: the next book number is 0 and the next page 502 passes through
        ' unchanged.
        info = processor.GetBookTypeAutoRollInfo("A", "499", 502, True, False, 500, 3, IncrementTypes.Stamp)
        Assert.Equal({0, 502}, {info.BookTypeNextBookNumber, info.BookTypeNextAvailablePage})
    End Sub

    ''' <summary>
    ''' Sources and return methods replaced as whole lists, with temporary ids resolved and customer
    ''' defaults cleared, then the validation messages for renames, taken names and blank names.
    ''' </summary>
    <Fact>
    Public Sub SourcesAndReturnMethodsSavedAndValidated()
        Dim processor As New DocumentProcessor(ConnectionString)
        Dim dal As New DocumentDal(ConnectionString)
        Dim old As New DocumentReturnMethod With {.ReturnMethodName = "OLD"}
        Dim mail As New DocumentReturnMethod With {.ReturnMethodName = "MAIL"}
        ' Added through the DAL so each gets a stored id before the customer refers to them.
        dal.AddReturnMethod(old)
        dal.AddReturnMethod(mail)
        Dim counter As New DocumentSource With {.SourceName = "COUNTER"}
        dal.AddSource(counter)
        ' The customer's defaults point at OLD and COUNTER, which the update below leaves out.
        Dim customer = _Add(New CustomerEntity With {.Name = "TITLE CO", .SelectionName = "TITLE CO", .ReturnMethodID = old.ReturnMethodID, .SourceTypeID = counter.SourceID})

        ' The new method's temporary id in the new source becomes its stored id; the sources and methods left out go, and the customer's defaults with them.
        Dim pickup As New DocumentReturnMethod With {.ReturnMethodID = -1, .ReturnMethodName = "PICKUP", .IsNew = True}
        ' EFILE allows the unsaved PICKUP by its temporary id -1 and MAIL by its stored id.
        Dim efile As New DocumentSource With {.SourceName = "EFILE", .AllowedReturnTypes = New List(Of Integer) From {-1, mail.ReturnMethodID}}
        ' The lists are the full wanted set, so OLD and COUNTER, being absent, are deleted.
        processor.UpdateSourcesAndReturnMethods(New List(Of DocumentSource) From {efile}, New List(Of DocumentReturnMethod) From {mail, pickup})
        Assert.Equal({"MAIL", "PICKUP"}, processor.GetReturnMethods().Select(Function(r) r.ReturnMethodName).ToArray())
        Dim saved = processor.GetSources().Single()
        Assert.Equal({"EFILE", "EFILE"}, {saved.SourceName, processor.GetSourceName(efile.SourceID)})
        ' The -1 in AllowedReturnTypes was replaced by PICKUP's stored id, and
        ' pickup.ReturnMethodID itself was updated to that id.
        Assert.Equal({mail.ReturnMethodID, pickup.ReturnMethodID}, saved.AllowedReturnTypes.OrderBy(Function(id) id).ToArray())
        ' SourceFilter limits the methods to those EFILE allows, after the custom first item.
        Dim selection = processor.GetReturnMethodsForSelection(New ReturnMethodCriteria With {.SourceFilter = efile.SourceID, .AddCustomFirstItem = True, .CustomFirstItemText = "(none)"})
        Assert.Equal({"(none)", "MAIL", "PICKUP"}, selection.Select(Function(r) r.DisplayText).ToArray())
        ' True adds a blank first entry ahead of the sources.
        Assert.Equal({"", "EFILE"}, processor.GetSourcesForSelection(True).Select(Function(s) s.DisplayText).ToArray())
        Assert.Equal("PICKUP", processor.GetReturnMethodName(pickup.ReturnMethodID))
        Using ctx As New DocuProDataContext(ConnectionString)
            Dim reread = ctx.CustomerEntities.Find(customer.CustomerId)
            Assert.Null(reread.ReturnMethodID)
            Assert.Null(reread.SourceTypeID)
            ' Points the customer's defaults at EFILE and MAIL again so the rename checks below
            ' find one customer using them.
            reread.SourceTypeID = efile.SourceID
            reread.ReturnMethodID = mail.ReturnMethodID
            ctx.SaveChanges()
        End Using

        ' Renaming a customer's default warns; a taken or blank name is refused.
        Assert.Equal("This Source Type is associated with 1 customer. Are you sure you want to change the default for this customer?",
                     processor.ValidateDocumentSource(New DocumentSource With {.SourceID = efile.SourceID, .SourceName = "E-FILE"}).Single().Message)
        ' A change of letter case only raises no message.
        Assert.Empty(processor.ValidateDocumentSource(New DocumentSource With {.SourceID = efile.SourceID, .SourceName = "efile"}))
        ' A new source (no id) with a name already stored is refused as Critical.
        Assert.Equal(ErrorSeverity.Critical, processor.ValidateDocumentSource(New DocumentSource With {.SourceName = "EFILE"}).Single().Severity)
        ' Renaming MAIL, the customer's default method, only warns.
        Assert.Equal(ErrorSeverity.Warning, processor.ValidateDocumentReturnMethod(New DocumentReturnMethod With {.ReturnMethodID = mail.ReturnMethodID, .ReturnMethodName = "POST"}).Single().Severity)
        ' First is used because the blank name may be one of several messages.
        Assert.Equal("Return Method name is required. Please enter a name.", processor.ValidateDocumentReturnMethod(New DocumentReturnMethod With {.ReturnMethodName = ""}).First().Message)
    End Sub

    ''' <summary>
    ''' The XML search API: department and role checks, validated and unvalidated documents, page
    ''' images returned as base64, a single-document filter, and users who see nothing.
    ''' </summary>
    <Fact>
    Public Sub DocumentApiSearchReturnsThePagesOfTheUsersDocuments()
        Dim processor As New DocumentProcessor(ConnectionString)
        ' The user's API role holds view_nonvalidated and the user belongs to department 301 only.
        Dim user = _Add(New UserEntity With {.UserName = "apiuser", .Active = True})
        Dim role = _Add(New RoleEntity With {.RoleName = "API"})
        _Add(New UserRoleEntity With {.UserId = user.UserId, .RoleId = role.RoleId})
        _Add(New RoleKeyEntity With {.RoleId = role.RoleId, .KeyId = "view_nonvalidated"})
        _Add(New UserDepartmentEntity With {.UserId = user.UserId, .DepartmentId = 301})
        Dim pageType = _Add(New ImageTypeEntity With {.Name = "API PAGE", .IsPrivate = False})
        Dim instrument = _Add(New InstrumentEntity With {.Name = "API DEED", .Code = "AD"})
        ' Department 301 documents on the two days of the range, one not validated; API-3 is later
        ' than the range and API-4 is in department 302.
        Dim document = _AddDocument("API-1", 301, New Date(2026, 4, 9, 10, 0, 0), instrument.InstrumentId)
        Dim unvalidated = _AddDocument("API-2", 301, New Date(2026, 4, 10, 15, 0, 0), instrument.InstrumentId, validated:=False)
        _AddDocument("API-3", 301, New Date(2026, 4, 20, 10, 0, 0), instrument.InstrumentId)
        _AddDocument("API-4", 302, New Date(2026, 4, 9, 10, 0, 0), instrument.InstrumentId)
        ' One page file on disk that both image rows point to.
        _WritePage("api", "1.tif")
        _Add(New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 1, .RelativePath = "api", .Filename = "1.tif", .ImageTypeId = pageType.ImageTypeId})
        _Add(New ImageEntity With {.DocumentId = unvalidated.DocumentId, .PageNumber = 1, .RelativePath = "api", .Filename = "1.tif", .ImageTypeId = pageType.ImageTypeId})

        ' A recording date range with a results limit; the test expects documents of both the
        ' begin day and the endExclusive day.
        Dim request = "<xmlSearchRequest><query resultsLimit=""10""><searchFilters><RangeFilter name=""recordingDate""><beginInclusive>4/9/2026</beginInclusive>" &
                      "<endExclusive>4/10/2026</endExclusive></RangeFilter></searchFilters></query></xmlSearchRequest>"
        Dim result = processor.GetDocumentsForAPISearch(request, True, "apiuser")
        ' The answer as the service sends it: the document set in XML.
        Dim xml As New StringWriter()
        ' Serializing the document set with XmlSerializer checks the element names a client would
        ' receive, not only the objects.
        Call New XmlSerializer(GetType(DocuProCommon.DocumentAPI.Document.documentSet)).Serialize(xml, result.DocumentSet)
        Dim answer = XDocument.Parse(xml.ToString())
        ' Both days of the range, of the user's department only.
        Assert.Equal({"API-1", "API-2"}, answer.Descendants("documenttitle").Select(Function(e) e.Value).ToArray())
        Dim pages = answer.Descendants("documentSetDocumentAttachmentsMultiimageImage").ToList()
        Assert.Equal(2, pages.Count)
        ' The user may see the document that is not validated, but not its pages: its page is listed without its image.
        Assert.Null(pages(1).Element("Value"))
        ' Decoding the base64 and reading two pixels proves the bytes of the written page were
        ' returned.
        Using page As New Bitmap(New MemoryStream(Convert.FromBase64String(pages(0).Element("Value").Value)))
            Assert.Equal(Color.FromArgb(255, 0, 0, 0), page.GetPixel(10, 10))
            Assert.Equal(Color.FromArgb(255, 255, 255, 255), page.GetPixel(75, 75))
        End Using

        ' A single-document filter.
        request = String.Format("<query><searchFilters><Filter name=""DOCID"">{0}</Filter></searchFilters></query>", document.DocumentId)
        Assert.Equal("API-1", processor.GetDocumentsForAPISearch(request, False, "apiuser").DocumentSet.Document.Single().documenttitle)
        ' A user of no department, and an unknown user, see no documents.
        _Add(New UserEntity With {.UserName = "nodeptuser", .Active = True})
        Assert.Empty(processor.GetDocumentsForAPISearch(request, False, "nodeptuser").DocumentSet.Document)
        Assert.Empty(processor.GetDocumentsForAPISearch(request, False, "nosuchuser").DocumentSet.Document)
    End Sub

    ''' <summary>
    ''' Export of one document with parties, legals, assessor numbers and related documents in both
    ''' directions, each related entry carrying the other document's page.
    ''' </summary>
    <Fact>
    Public Sub ExportRecordsCarryPartiesLegalsRelatedDocumentsWithImagesAndAssessors()
        Dim processor As New DocumentProcessor(ConnectionString)
        Dim exported = _AddDocument("X-1", 501)
        Dim lister = _AddDocument("X-2", 501)
        Dim listed = _AddDocument("X-3", 501)
        _Add(New PartyEntity With {.DocumentId = exported.DocumentId, .PartyName = "SELLER", .PartyType = PartyTypes.Grantor, .SortOrder = 1})
        _Add(New PartyEntity With {.DocumentId = exported.DocumentId, .PartyName = "BUYER", .PartyType = PartyTypes.Grantee, .SortOrder = 2})
        _Add(New LegalEntity With {.DocumentId = exported.DocumentId, .Legal = "LOT 1", .SortOrder = 1})
        _Add(New AssessorNumberEntity With {.DocumentId = exported.DocumentId, .AssessorNumber1 = "P-100", .Sort = 1})
        ' X-2 lists X-1 as related, so X-2 shows up among the exported document's
        ' RelatedFromDocuments.
        _Add(New RelatedDocumentEntity With {.DocumentId = lister.DocumentId, .RelatedDocumentId = exported.DocumentId, .SortOrder = 1, .Comments = ""})
        ' X-1 lists X-3, so X-3 shows up among its RelatedToDocuments.
        _Add(New RelatedDocumentEntity With {.DocumentId = exported.DocumentId, .RelatedDocumentId = listed.DocumentId, .SortOrder = 1, .Comments = ""})
        ' One page row per document, named after its number, so each related entry's image can be
        ' told apart.
        For Each page In {exported, lister, listed}
            _Add(New ImageEntity With {.DocumentId = page.DocumentId, .PageNumber = 1, .RelativePath = "x", .Filename = page.DocumentNumber & ".tif"})
        Next

        Dim result = processor.GetDocumentsForExport(New DocumentExportCriteria With {.DocumentIds = New List(Of Integer) From {exported.DocumentId}, .IncludeParties = True,
            .IncludeLegals = True, .IncludeRelatedDocuments = True, .IncludeRelatedDocumentImages = True, .IncludePrivateImages = True, .IncludeExtendedFields = True}).Single()
        ' Parties come back in SortOrder, grantor first.
        Assert.Equal({"SELLER", "BUYER"}, result.Parties.Select(Function(p) p.PartyName).ToArray())
        Assert.Equal("LOT 1", result.Legals.Single().Legal)
        Assert.Equal("P-100", result.Assessors.Single().Number)
        Dim relatedTo = result.RelatedToDocuments.Single()
        ' The related-to entry carries X-3's page.
        Assert.Equal({listed.DocumentId}, relatedTo.Images.Select(Function(i) i.DocumentId.Value).ToArray())
        Dim relatedFrom = result.RelatedFromDocuments.Single()
        Assert.Equal(lister.DocumentId, relatedFrom.RelatedDocumentId)
        ' The related-from entry carries X-2's page.
        Assert.Equal({"X-2"}, relatedFrom.Images.Select(Function(i) i.DocumentNumber).ToArray())
    End Sub

    ''' <summary>
    ''' Image listing against files on disk, compared with image counts and the private-image
    ''' checks.
    ''' </summary>
    <Fact>
    Public Sub ImagesListedOnlyWhenTheirFileIsThere()
        Dim processor As New DocumentProcessor(ConnectionString)
        Dim document = _AddDocument("IMG-1", 601)
        ' The DAL's path reads resource_path\Images\..., the API search's resource_path\images\...
        Dim fullPath = Path.Combine(_resourcePath, "Images", "img", "1.tif")
        Directory.CreateDirectory(Path.GetDirectoryName(fullPath))
        ' 100 zero bytes, so the file size reported in OriginalFileBytes can be compared exactly.
        File.WriteAllBytes(fullPath, New Byte(99) {})
        _Add(New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 1, .RelativePath = "img", .Filename = "1.tif"})
        ' No file is written for page 2, so it is left out of the image list.
        _Add(New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 2, .RelativePath = "img", .Filename = "missing.tif"})
        Dim ids As New List(Of Integer) From {document.DocumentId}

        Dim image = processor.GetDocumentImagesForDocuments(New GetDocumentImagesCriteria With {.DocumentIds = ids, .IncludePrivateImages = True}).Single()
        Assert.Equal(1, image.PageNumber)
        Assert.Equal(New FileInfo(fullPath).Length, image.OriginalFileBytes)
        Assert.StartsWith(_resourcePath, image.ImagePath)
        ' The total counts image rows, so page 2 counts even though its file is absent.
        Assert.Equal(2, processor.GetTotalImageCountForDocuments(ids, True))
        ' Neither image row has an image type set, and both private checks are expected to be
        ' False.
        Assert.False(processor.DoDocumentsContainAnyPrivateImages(ids))
        Assert.False(processor.DoDocumentsContainOnlyPrivateImages(ids))
    End Sub

    ''' <summary>
    ''' Department filtering for the documents grid: the selected departments are intersected with
    ''' the user's, and no user id means no restriction.
    ''' </summary>
    <Fact>
    Public Sub DocumentsGridKeepsToTheUsersDepartments()
        Dim processor As New DocumentProcessor(ConnectionString)
        Dim user = _Add(New UserEntity With {.UserName = "griduser", .Active = True})
        _Add(New UserDepartmentEntity With {.UserId = user.UserId, .DepartmentId = 701})
        _Add(New UserDepartmentEntity With {.UserId = user.UserId, .DepartmentId = 702})
        For Each department In {701, 702, 703}
            _AddDocument("GRID-" & department, department)
        Next
        ' Runs the grid query for the given selected departments and returns the sorted document
        ' numbers.
        Dim grid = Function(departments As Integer()) processor.GetDocumentsForDocumentGrids(New DocumentSearchCriteria(Of DocumentsGridDocumentQueryableItem) With {
            .FilterByCurrentUserDepartments = True, .UserId = user.UserId, .DepartmentFilters = departments.ToList()}).Select(Function(d) d.DocumentNumber).OrderBy(Function(n) n).ToArray()
        ' A selected department the user is not in is dropped; none selected means all the user's.
        Assert.Equal({"GRID-702"}, grid({702, 703}))
        Assert.Equal({"GRID-701", "GRID-702"}, grid({}))
        ' Only departments the user is not in: none.
        Assert.Empty(grid({703}))
        ' Without a user id no restriction applies.
        Assert.Equal({"GRID-701", "GRID-702", "GRID-703"}, processor.GetDocumentsForDocumentGrids(New DocumentSearchCriteria(Of DocumentsGridDocumentQueryableItem) With {
            .FilterByCurrentUserDepartments = True}).Select(Function(d) d.DocumentNumber).Where(Function(n) n.StartsWith("GRID-")).OrderBy(Function(n) n))
    End Sub

    ''' <summary>
    ''' A document is flagged for iDoc only when both its department and its primary instrument have
    ''' ExportToiDoc set; each of the three cases clears one side.
    ''' </summary>
    <Fact>
    Public Sub DocumentFlaggedForIDocOnlyWithInstrumentAndDepartmentFlagged()
        Dim processor As New DocumentProcessor(ConnectionString)
        Dim flagged = _Add(New DepartmentEntity With {.DepartmentName = "IDOC ON", .ExportToiDoc = True})
        Dim unflagged = _Add(New DepartmentEntity With {.DepartmentName = "IDOC OFF", .ExportToiDoc = False})
        Dim exported = _Add(New InstrumentEntity With {.Name = "IDOC DEED", .ExportToiDoc = True})
        Dim kept = _Add(New InstrumentEntity With {.Name = "IDOC LIEN", .ExportToiDoc = False})
        Assert.True(processor.IsDocumentFlaggedForIDoc(_AddDocument("IDOC-1", flagged.DepartmentId, instrumentId:=exported.InstrumentId).DocumentId))
        Assert.False(processor.IsDocumentFlaggedForIDoc(_AddDocument("IDOC-2", unflagged.DepartmentId, instrumentId:=exported.InstrumentId).DocumentId))
        Assert.False(processor.IsDocumentFlaggedForIDoc(_AddDocument("IDOC-3", flagged.DepartmentId, instrumentId:=kept.InstrumentId).DocumentId))
    End Sub

    ''' <summary>
    ''' Daily counts per source with zero points filled in, and the e-recording breakdown by vendor.
    ''' </summary>
    <Fact>
    Public Sub RecordingVolumeChartHasAPointForEverySourceEveryDay()
        Dim processor As New DocumentProcessor(ConnectionString)
        ' Two sources on the first day and only PAPER on the second, so the second day must get a
        ' zero ERECORDING point.
        _AddDocument("VOL-1", 801, New Date(2026, 6, 1, 9, 0, 0), source:="PAPER")
        _AddDocument("VOL-2", 801, New Date(2026, 6, 1, 10, 0, 0), source:="ERECORDING")
        _AddDocument("VOL-3", 801, New Date(2026, 6, 2, 9, 0, 0), source:="PAPER")
        Dim points = processor.GetRecordingVolumeBySourceChartData(New RecordingVolumeBySourceCriteria With {.DepartmentIds = New List(Of Integer) From {801},
            .StartDate = New Date(2026, 6, 1), .EndDate = New Date(2026, 6, 2)})
        Assert.Equal({"06-01 ERECORDING 1", "06-01 PAPER 1", "06-02 ERECORDING 0", "06-02 PAPER 1"},
                     points.Select(Function(p) p.Argument.ToString("MM-dd") & " " & p.Source & " " & p.Value).OrderBy(Function(s) s).ToArray())
        ' E-recorded documents without a vendor are counted under one "Unknown".
        Dim vendor = _Add(New EVendorEntity With {.VendorName = "VOL VENDOR"})
        ' Four e-recorded documents on one day, two without a vendor and two with VOL VENDOR,
        ' giving counts of 2 and 2.
        For Each vendorId In New Integer?() {Nothing, vendor.EVendorID, vendor.EVendorID, Nothing}
            ' Added directly rather than through _AddDocument, so these have no instruments;
            ' department 802 keeps them out of the 801 query above.
            _Add(New DocumentEntity With {.DocumentNumber = "VOL-E", .DepartmentId = 802, .ReturnToSelectionName = "", .DateRecorded = New Date(2026, 6, 3, 9, 0, 0), .Source = "ERECORDING", .IsERecorded = True, .EVendorId = vendorId})
        Next
        Dim point = processor.GetRecordingVolumeBySourceChartData(New RecordingVolumeBySourceCriteria With {.DepartmentIds = New List(Of Integer) From {802},
            .StartDate = New Date(2026, 6, 3), .EndDate = New Date(2026, 6, 3)}).Single()
        Assert.Equal({"Unknown 2", "VOL VENDOR 2"}, point.eRecordingVendorBreakdown.Select(Function(b) b.VendorName & " " & b.DocumentCount).OrderBy(Function(s) s))
    End Sub

    ''' <summary>
    ''' Processor calls that hand through to DAL reads and writes: documents, instruments, file
    ''' numbers, lookups by number, custom fields, e-packages and removal.
    ''' </summary>
    <Fact>
    Public Sub DocumentPassThroughs()
        Dim processor As New DocumentProcessor(ConnectionString)
        Dim instrument = _Add(New InstrumentEntity With {.Name = "PT DEED"})
        Dim department = _Add(New DepartmentEntity With {.DepartmentName = "PT RECORDING"})
        Dim document As New DocumentEntity With {.DocumentNumber = "PT-1", .DocumentNumberPadded = "PT-1", .DepartmentId = department.DepartmentId, .ReturnToSelectionName = "",
            .DateRecorded = New Date(2026, 7, 1), .Notes = "note"}
        ' Adding fills document.DocumentId, which every later call uses.
        processor.AddDocumentEntity(document)
        processor.AddDocumentInstrumentEntity(New DocumentInstrumentEntity With {.DocumentId = document.DocumentId, .InstrumentId = instrument.InstrumentId, .IsPrimary = True, .Book = "9"})
        processor.UpdateFileNumber(document.DocumentId, "F-9")
        ' Reread with all four include flags set, showing the file number was stored.
        Assert.Equal("F-9", processor.GetDocumentEntity(document.DocumentId, True, True, True, True).FileNumber)
        Assert.Equal("9", processor.GetDocumentEntityByNumber("PT-1", department.DepartmentId, True).DocumentInstruments.Single().Book)
        Assert.Equal(instrument.InstrumentId, processor.GetPrimaryDocumentInstrumentEntity(document.DocumentId, True).InstrumentId)
        ' Both id lookups return Long, hence the CLng on the expected id.
        Assert.Equal({CLng(document.DocumentId), CLng(document.DocumentId)}, {processor.GetDocumentIdByNumber("PT-1"), processor.GetDocumentIdByNumberAndDepartment("PT-1", department.DepartmentId)})
        Assert.Equal({"PT-1", "note", "False"}, {processor.GetDocumentNumberForDocumentID(document.DocumentId), processor.GetDocumentNotes(document.DocumentId), processor.IsDocumentAssociatedWithReceipt(document.DocumentId)})
        Assert.True(processor.IsDocumentNumberInUseForDepartment("PT-1", department.DepartmentId))
        Assert.True(processor.DoesDocumentExist("PT-1", department.DepartmentId))
        Assert.Equal("PT RECORDING", processor.GetDocumentsByDateDepartment(New Date(2026, 7, 1), New Date(2026, 7, 1), New List(Of Integer) From {department.DepartmentId}).Single().Department)
        ' ResetModifiedDate returns the documents recorded in the department from the start date,
        ' here only PT-1.
        Assert.Equal(document.DocumentId, processor.ResetModifiedDate(New DocumentResyncCriteria With {.StartDateRecorded = New Date(2026, 7, 1), .DepartmentIds = New List(Of Integer) From {department.DepartmentId}}).Documents.Single().DocumentId)

        ' Custom fields, customers and e-packages come from DALs the processor builds itself.
        Dim field = _Add(New CustomFieldEntity With {.FieldName = "Parcel", .FieldType = "Text"})
        ' A value of the custom field for PT-1, which the lookup by document id returns.
        _Add(New CustomFieldValueEntity With {.FieldId = field.FieldId, .DocumentId = document.DocumentId, .FieldValue = "12"})
        Assert.Equal("12", processor.GetCustomFieldInformationByDocumentId(New List(Of Integer) From {document.DocumentId}).Single().FieldValue)
        Dim vendor = _Add(New EVendorEntity With {.VendorName = "PT VENDOR"})
        Dim package = _Add(New EPackageEntity With {.PackageNumber = "PKG-1", .EVendorID = vendor.EVendorID, .GovToGovePackageFileName = ""})
        ' PT-1 is the second document of package PKG-1.
        _Add(New EPackageDocumentEntity With {.EPackageID = package.EPackageID, .DocumentID = document.DocumentId, .DocumentSequence = 2})
        Assert.Equal(CLng(document.DocumentId), processor.GetDocumentIDForEPackageAndSequence("PKG-1", 2, vendor.EVendorID))
        ' A sequence with no document in the package returns 0.
        Assert.Equal(0L, processor.GetDocumentIDForEPackageAndSequence("PKG-1", 3, vendor.EVendorID))

        ' A document with no department and no instrument, added only to be removed.
        Dim bare As New DocumentEntity With {.DocumentNumber = "PT-2", .DocumentNumberPadded = "PT-2", .ReturnToSelectionName = ""}
        processor.AddDocumentEntity(bare)
        ' After RemoveDocument, the lookup by id no longer finds it.
        processor.RemoveDocument(bare.DocumentId)
        Assert.False(processor.DoesDocumentExist(bare.DocumentId))
    End Sub

End Class
