Imports Xunit

Public Class NortaLixTests

    <Fact>
    Public Sub IsPortalReadsTheAppSetting()
        Assert.True(NortaLix.PortalSettings.IsPortal())
    End Sub

End Class
