Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' The facts of the server recorded in the server inventory.
    ''' </summary>
    Public Class DPServerInfoArgs

        Public Property ServerName As String

        Public Property ServerIP As String

        Public Property DocuProServerVersion As String

        Public Property OperatingSystem As String

        Public Property SQLServerName As String

        Public Property SQLServerVersion As String

        Public Property CPU As String

        Public Property Memory As String

        Public Property FreeDiskSpace As String

    End Class

End Namespace
