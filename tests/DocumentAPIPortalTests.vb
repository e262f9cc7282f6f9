Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.ServiceModel
Imports DocumentAPIPortal
Imports DocumentAPIPortal.Domain
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' Hosts the stand-in Document API service (stubs/DocumentAPIService) on the endpoints of App.config, over an
''' in-memory store holding two documents of one clerk's department (another clerk has another), the first with one page
''' of 400 KB (beyond the bindings' default limits).
''' </summary>
Public Class DocumentAPIServiceFixture
    Implements IDisposable

    ''' <summary>
    ''' The fixture and the hosted service both open their contexts with this one string, so the
    ''' service answers from the rows the constructor writes here.
    ''' </summary>
    Public Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DocumentAPIPortalTests"
    ''' <summary>
    ''' Id of the first document, the only one given a page image; each test asks the service for it
    ''' by this id.
    ''' </summary>
    Public ReadOnly DocumentId As Integer
    ''' <summary>
    ''' Saved below as the resource_path option. The page file goes under its images\api folder,
    ''' which the image row's RelativePath "api" and Filename "1.tif" point to.
    ''' </summary>
    Private ReadOnly _resourcePath As String = Path.Combine(Path.GetTempPath(), "DocumentAPIPortalTests")
    ''' <summary>
    ''' Opened at the end of the constructor and aborted in Dispose, so one host serves every test
    ''' of the class.
    ''' </summary>
    Private ReadOnly _host As ServiceHost

    Public Sub New()
        ' The store has to exist before any context adds rows to it.
        TestStore.Create(New DocuProDataContext(ConnectionString))
        Using ctx As New DocuProDataContext(ConnectionString)
            ctx.OptionEntities.Add(New OptionEntity With {.OptionKey = "resource_path", .OptionValue = _resourcePath})
            ' Saved on its own so that user.UserId is filled in before the department link below
            ' uses it.
            Dim user = ctx.UserEntities.Add(New UserEntity With {.UserName = "apiclerk", .Active = True})
            ctx.SaveChanges()
            Dim other = ctx.UserEntities.Add(New UserEntity With {.UserName = "otherclerk", .Active = True})
            ctx.SaveChanges()
            ' The first clerk gets department 801, which holds both documents. The second clerk's
            ' 802 holds none, and the web test's last check relies on that.
            ctx.UserDepartmentEntities.Add(New UserDepartmentEntity With {.UserId = user.UserId, .DepartmentId = 801})
            ctx.UserDepartmentEntities.Add(New UserDepartmentEntity With {.UserId = other.UserId, .DepartmentId = 802})
            ctx.SaveChanges()
        End Using
        ' Only the first document's id is kept. The second, in the same department, is there for
        ' the range search and the external-id lookup.
        DocumentId = _AddDocument("2026-000801")
        _AddDocument("2026-000802")
        Directory.CreateDirectory(Path.Combine(_resourcePath, "images", "api"))
        ' A page 400 pixels wide, so _PageWidth can show the image came back whole by reading 400
        ' after the round trip.
        Using page As New Bitmap(400, 250)
            page.Save(Path.Combine(_resourcePath, "images", "api", "1.tif"), ImageFormat.Tiff)
        End Using
        Using ctx As New DocuProDataContext(ConnectionString)
            ' Saved before the image row so that pageType.ImageTypeId is known when the row refers
            ' to it. The type is not private.
            Dim pageType = ctx.ImageTypeEntities.Add(New ImageTypeEntity With {.Name = "PAGE", .IsPrivate = False})
            ctx.SaveChanges()
            ctx.ImageEntities.Add(New ImageEntity With {.DocumentId = DocumentId, .PageNumber = 1, .RelativePath = "api", .Filename = "1.tif", .ImageTypeId = pageType.ImageTypeId})
            ctx.SaveChanges()
        End Using
        ' WCF would dispatch the service's calls through the runner's synchronization context.
        Dim context = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        _host = New ServiceHost(New DocumentAPIService.DocumentAPIService(ConnectionString))
        _host.Open()
        ' The runner's context is put back once the host is open, so only the host's opening runs
        ' without it.
        Threading.SynchronizationContext.SetSynchronizationContext(context)
    End Sub

    Private Function _AddDocument(number As String) As Integer
        ' Every document here is in department 801 with one page and a validated date. Its padded
        ' number is the number itself, and it was recorded at 9:00 on the day the web search asks
        ' for.
        Dim document As New DocumentEntity With {.DocumentNumber = number, .DocumentNumberPadded = number, .DepartmentId = 801, .ReturnToSelectionName = "",
            .DateRecorded = New Date(2026, 5, 4, 9, 0, 0), .CreateDateTime = New Date(2026, 5, 4), .Pages = 1, .ValidatedDate = New Date(2026, 5, 5)}
        document.DocumentInstruments.Add(New DocumentInstrumentEntity With {.IsPrimary = True, .Book = "B1", .Page = "P1"})
        ' The DAL fills document.DocumentId while it saves the document, its primary instrument
        ' and the event log, so the id is read only after this call.
        Call New DocumentDal(ConnectionString).AddDocumentEntityWithRelatedEntities(document, New EventLogEntity With {.Title = "Document Created", .ItemType = ItemTypes.Document})
        Return document.DocumentId
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Abort tears the host down at once instead of waiting for open sessions to end, as Close
        ' would.
        _host.Abort()
    End Sub

End Class

''' <summary>
''' The Document API clients (004) against the stand-in service: the connection factory by endpoint name and
''' address, the four queries with the captured credentials, the portal flag.
''' </summary>
Public Class DocumentAPIPortalTests
    Implements IClassFixture(Of DocumentAPIServiceFixture)

    Private ReadOnly _service As DocumentAPIServiceFixture

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test starts with this thread's credentials
    ''' set to the first clerk, whose department holds both documents.
    ''' </summary>
    Public Sub New(service As DocumentAPIServiceFixture)
        _service = service
        ' What the host's WCF validator does with its caller's credentials.
        Call New DocumentWebAPIAuthenticationValidator().Validate("apiclerk", "pw")
    End Sub

    <Fact>
    Public Sub WebConnectionAnswersTheFourQueriesFromTheData()
        ' The factory picks the connector by endpoint name and address; the web endpoint is
        ' expected to give the web connector type.
        Dim connector = DocumentAPIServiceConnectionFactory.Connection("DocumentAPIWeb", "http://127.0.0.1:18602/DocumentAPI")
        Assert.IsType(Of DocumentAPIServiceWebConnector)(connector)
        ' The same name and address give back the connector already open.
        Assert.Same(connector, DocumentAPIServiceConnectionFactory.Connection("DocumentAPIWeb", "http://127.0.0.1:18602/DocumentAPI"))

        ' Both ends of the range name the same day, yet both documents recorded at 9:00 that day
        ' are expected back, so the end day is taken whole.
        Dim found = XDocument.Parse(connector.GetDocuments("<xmlSearchRequest><query><searchFilters><RangeFilter name=""RECORDINGDATE"">" &
            "<beginInclusive>5/4/2026</beginInclusive><endExclusive>5/4/2026</endExclusive></RangeFilter></searchFilters></query></xmlSearchRequest>"))
        ' Titles come back in document-number order.
        Assert.Equal({"2026-000801", "2026-000802"}, found.Descendants("documenttitle").Select(Function(e) e.Value).ToArray())

        ' True asks for the page image, which _PageWidth decodes below.
        Dim withImage = XDocument.Parse(connector.GetDocument(_service.DocumentId, True))
        Assert.Equal("2026-000801", withImage.Descendants("documenttitle").Single().Value)
        Assert.Equal(400, _PageWidth(withImage))
        ' Without the image, the attachment element still comes back but has no Value child.
        Assert.Null(XDocument.Parse(connector.GetDocument(_service.DocumentId, False)).Descendants("documentSetDocumentAttachmentsMultiimageImage").Single().Element("Value"))

        ' The external id used here is the second document's number.
        Assert.Equal("2026-000802", XDocument.Parse(connector.GetDocumentsByExternalId("2026-000802", False)).Descendants("documenttitle").Single().Value)
        Dim attachment = XDocument.Parse(connector.GetDocumentAttachment(_service.DocumentId))
        ' The attachment id is the document id followed by ".A0"; a document id of 7 would give
        ' "7.A0".
        Assert.Equal(String.Format("{0}.A0", _service.DocumentId), attachment.Descendants("documentid").Single().Value)

        ' The user name the connector passes on is the one whose departments the search keeps to.
        Call New DocumentWebAPIAuthenticationValidator().Validate("otherclerk", "pw")
        ' The second clerk's department holds no documents, so the same request now finds no
        ' title.
        Assert.Empty(XDocument.Parse(connector.GetDocument(_service.DocumentId, False)).Descendants("documenttitle"))
        connector.Disconnect()
    End Sub

    <Fact>
    Public Sub PluginConnectionAnswersOverTheConfiguredEndpoint()
        ' The plugin endpoint over net.tcp gives the configured connector, whose binding is read
        ' from App.config.
        Dim connector = DocumentAPIServiceConnectionFactory.Connection("DocumentAPIPlugin", "net.tcp://127.0.0.1:18603/DocumentAPIPlugin")
        Assert.IsType(Of DocumentAPIServiceConfiguredConnector)(connector)
        Dim withImage = XDocument.Parse(connector.GetDocument(_service.DocumentId, True))
        Assert.Equal("2026-000801", withImage.Descendants("documenttitle").Single().Value)
        ' The width of 400 only comes back if the configured binding admits a reply larger than
        ' the default limits.
        Assert.Equal(400, _PageWidth(withImage))
        connector.Disconnect()
    End Sub

    <Fact>
    Public Sub CredentialsAreCapturedOnlyWithBothValues()
        ' An empty password is refused with a SecurityException.
        Assert.Throws(Of System.Security.SecurityException)(Sub() Call New DocumentWebAPIAuthenticationValidator().Validate("apiclerk", ""))
        ' The refused call leaves the name that the constructor set in place.
        Assert.Equal("apiclerk", DocumentWebAPIAuthenticationValidator.UserName)
        ' Another caller, validated on its own thread, leaves this caller's credentials as they are.
        Dim otherCaller As New Threading.Thread(Sub() Call New DocumentWebAPIAuthenticationValidator().Validate("otherclerk", "pw"))
        otherCaller.Start()
        ' Join waits for the other thread's validation to finish before the name is read again, so
        ' the check does not race it.
        otherCaller.Join()
        Assert.Equal("apiclerk", DocumentWebAPIAuthenticationValidator.UserName)
        ' Under this test configuration the portal flag reads as set.
        Assert.True(DocumentAPIServicePortalSettings.IsPortal())
    End Sub

    ''' <summary>
    ''' Decodes the base64 Value of the single image element into a bitmap and returns its width.
    ''' Single throws if the reply holds no image element or more than one.
    ''' </summary>
    Private Shared Function _PageWidth(reply As XDocument) As Integer
        Using page As New Bitmap(New MemoryStream(Convert.FromBase64String(reply.Descendants("documentSetDocumentAttachmentsMultiimageImage").Single().Element("Value").Value)))
            Return page.Width
        End Using
    End Function

End Class
