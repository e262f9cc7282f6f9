Imports System.ServiceModel
Imports NortaLix
Imports Xunit

''' <summary>Hosts the stand-in e-recording service (stubs/ERecordingService) on the endpoints of App.config.</summary>
Public Class ERecordingServiceFixture
    Implements IDisposable

    Public Const UserName As String = "clerk"
    Public Const Password As String = "s3cret"

    ''' <summary>
    ''' One service instance is built with these credentials and serves every call through the host;
    ''' xUnit creates this fixture once for the whole test class and disposes it after the last
    ''' test.
    ''' </summary>
    Private ReadOnly _host As New ServiceHost(New ERecordingService.RecorderService(UserName, Password))

    Public Sub New()
        _host.Open()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _host.Close()
    End Sub

End Class

Public Class NortaLixTests
    Implements IClassFixture(Of ERecordingServiceFixture)

    ''' <summary>
    ''' These two packages differ only in the document type; the tests expect the deed to come back
    ''' Recorded and the lien Rejected, with the rejection text naming 'Lien'.
    ''' </summary>
    Private Const _deed As String = "<PRIA_REQUEST><PACKAGE><PRIA_DOCUMENT _Type=""Deed"" /></PACKAGE></PRIA_REQUEST>"
    Private Const _lien As String = "<PRIA_REQUEST><PACKAGE><PRIA_DOCUMENT _Type=""Lien"" /></PACKAGE></PRIA_REQUEST>"

    ''' <summary>
    ''' xUnit builds a new test class instance for each test, so each test starts with the fixture's
    ''' valid credentials validated, even after a test that validated wrong ones.
    ''' </summary>
    Public Sub New()
        ' What a host's WCF validator does with its caller's credentials.
        Call New Authentication.UserAuthenticationValidator().Validate(ERecordingServiceFixture.UserName, ERecordingServiceFixture.Password)
    End Sub

    <Fact>
    Public Sub IsPortalReadsTheAppSetting()
        Assert.True(NortaLix.PortalSettings.IsPortal())
    End Sub

    <Theory>
    <InlineData(Domain.SourceType.Plugin, "ERecordingPlugin", "http://127.0.0.1:18601/Plugin", GetType(ConfiguredConnector))>
    <InlineData(Domain.SourceType.Service, "ERecordingService", "http://127.0.0.1:18601/Standard", GetType(StandardServiceWebBasedConnector))>
    <InlineData(Domain.SourceType.AlternateService, "ERecordingAlternateService", "http://127.0.0.1:18601/Alternate", GetType(AlternateServiceWebBasedConnector))>
    <InlineData(Domain.SourceType.LegacyService, "LegacyERecordingService", "http://127.0.0.1:18601/LegacyStandard", GetType(LegacyStandardServiceWebBasedConnector))>
    <InlineData(Domain.SourceType.LegacyAlternateService, "LegacyAlternateERecordingService", "http://127.0.0.1:18601/LegacyAlternate", GetType(LegacyAlternateServiceWebBasedConnector))>
    Public Sub PackageIsSubmittedAndFollowed(source As Domain.SourceType, configurationName As String, address As String, connectorType As Type)
        ' Each source type must map to its own connector class; the theory rows pair them, e.g.
        ' AlternateService with AlternateServiceWebBasedConnector.
        Dim connector = ConnectionFactory.Connection(configurationName, address, source)
        Assert.IsType(connectorType, connector)
        ' TransferPackage returns the handle that GetStatus and the two Retrieve calls take back.
        Dim recorded = connector.TransferPackage(_deed)
        Dim rejected = connector.TransferPackage(_lien)
        Assert.Equal("Recorded", connector.GetStatus(recorded))
        Assert.Equal("Rejected", connector.GetStatus(rejected))
        Assert.Contains("_RecordingNumber", connector.RetrieveRecordedPackage(recorded))
        Assert.Contains("'Lien'", connector.RetrieveRejectedPackage(rejected))
        ' Only the fee variant of the document type list carries Fee attributes.
        Assert.DoesNotContain("Fee=", connector.GetDocumentTypes())
        Assert.Contains("Name=""Deed"" Fee=""15.0""", connector.GetDocumentTypesWithFees())
        Assert.True(connector.CanConnect())
        connector.Disconnect()
        ' After Disconnect the connector is unusable; ThrowsAny also accepts types derived from
        ' ObjectDisposedException.
        Assert.ThrowsAny(Of ObjectDisposedException)(Function() connector.GetStatus(recorded))
    End Sub

    <Fact>
    Public Sub ConnectionKeepsItsConnectorUntilTheInputsChange()
        Dim service = ConnectionFactory.Connection("ERecordingService", String.Empty, Domain.SourceType.Service)
        ' The same three inputs must return the very same instance, not a new connector.
        Assert.Same(service, ConnectionFactory.Connection("ERecordingService", String.Empty, Domain.SourceType.Service))
        Dim plugin = ConnectionFactory.Connection(String.Empty, String.Empty, Domain.SourceType.Plugin)
        Assert.IsType(Of ConfiguredConnector)(plugin)
        Assert.True(plugin.CanConnect())
    End Sub

    <Fact>
    Public Sub ConnectionByFipsCodeGivesTheLastConnectorOutsideThePortal()
        ' In this portal host the FIPS-code overload is expected to throw.
        Assert.Throws(Of NotImplementedException)(Function() ConnectionFactory.Connection("19013"))
        ' A host whose config says IsPortal false: this config in a domain of its own.
        Dim config = IO.Path.Combine(IO.Path.GetTempPath(), "NortaLixTests.NotPortal.config")
        ' The plain string Replace works only if the config spells the setting exactly as
        ' "IsPortal" value="true"; any other spacing or quoting leaves the copy a portal config.
        IO.File.WriteAllText(config, IO.File.ReadAllText(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile).Replace("""IsPortal"" value=""true""", """IsPortal"" value=""false"""))
        ' The new domain keeps the current base directory so the test assemblies still load, but
        ' reads the copied config, and starts with its own static state.
        Dim notPortal = AppDomain.CreateDomain("NotPortal", Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = config})
        Try
            ' DoCallBack needs a Shared method, hence the separate routine below.
            notPortal.DoCallBack(AddressOf _LastConnectorByFipsCode)
        Finally
            ' Unloading in Finally frees the domain even when the callback's assertion fails.
            AppDomain.Unload(notPortal)
        End Try
    End Sub

    Private Shared Sub _LastConnectorByFipsCode()
        Dim connector = ConnectionFactory.Connection("ERecordingService", String.Empty, Domain.SourceType.Service)
        ' The FIPS-code overload must return the instance the three-argument call just created in
        ' this domain.
        Assert.Same(connector, ConnectionFactory.Connection("19013"))
    End Sub

    <Fact>
    Public Sub CapturedCredentialsGoToTheService()
        Dim validator As New Authentication.UserAuthenticationValidator()
        Dim plugin = ConnectionFactory.Connection("ERecordingPlugin", String.Empty, Domain.SourceType.Plugin)
        Dim alternate = ConnectionFactory.Connection("ERecordingAlternateService", String.Empty, Domain.SourceType.AlternateService)
        ' Validating a wrong password still succeeds, but the connectors created before it then
        ' fail to connect, so they read credentials at call time.
        validator.Validate(ERecordingServiceFixture.UserName, "wrong")
        Assert.False(plugin.CanConnect())
        Assert.False(alternate.CanConnect())
        validator.Validate(ERecordingServiceFixture.UserName, ERecordingServiceFixture.Password)
        Assert.True(plugin.CanConnect())
        ' An empty password is refused outright rather than stored.
        Assert.Throws(Of System.Security.SecurityException)(Sub() validator.Validate(ERecordingServiceFixture.UserName, String.Empty))
        ' Another caller, validated on its own thread, leaves this caller's credentials as they are.
        Dim otherCaller As New Threading.Thread(Sub() Call New Authentication.UserAuthenticationValidator().Validate("other", "wrong"))
        otherCaller.Start()
        otherCaller.Join()
        Assert.True(plugin.CanConnect())
        ' UserAuthenticated accepts the host's configured user name and password alone.
        Assert.True(Authentication.UserAuthenticationValidator.UserAuthenticated("portal-user", "portal-secret"))
        Assert.Throws(Of System.Security.SecurityException)(Function() Authentication.UserAuthenticationValidator.UserAuthenticated("<username>", "<password>"))
        ' The unqualified name is checked the same way: the configured pair passes and any other
        ' pair throws.
        Assert.True(UserAuthenticationValidator.UserAuthenticated("portal-user", "portal-secret"))
        Assert.Throws(Of System.Security.SecurityException)(Function() UserAuthenticationValidator.UserAuthenticated("J", "M"))
    End Sub

End Class
