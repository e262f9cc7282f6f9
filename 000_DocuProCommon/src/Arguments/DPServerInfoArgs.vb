Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' The DocuPro server details a county reports.
    ''' </summary>
    Public Class DPServerInfoArgs

        ''' <summary>
        ''' CountyID is the only number here; every other detail, the server and SQL Server versions
        ''' included, is plain text passed on as the reporting side words it.
        ''' </summary>
        Public Property CountyID As Integer

        Public Property ServerName As String

        Public Property ServerIP As String

        Public Property DocuProServerVersion As String

        Public Property OperatingSystem As String

        Public Property SQLServerName As String

        Public Property SQLServerVersion As String

        ''' <summary>
        ''' CPU, Memory and FreeDiskSpace are strings, so nothing here parses them, checks their
        ''' units or enforces a format.
        ''' </summary>
        Public Property CPU As String

        Public Property Memory As String

        Public Property FreeDiskSpace As String

    End Class

End Namespace
