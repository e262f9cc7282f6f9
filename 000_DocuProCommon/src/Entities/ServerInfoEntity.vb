Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ServerInfo table.
    ''' </summary>
    Public Class ServerInfoEntity

        Public Property ServerInfoId As Integer
        Public Property ServerName As String
        Public Property ServerIP As String
        Public Property OperatingSystem As String
        Public Property SQLServerName As String
        Public Property SQLServerVersion As String
        Public Property CPU As String
        ''' <summary>
        ''' Memory and FreeDiskSpace, like CPU and the version fields, are strings, so any units or
        ''' format come from whoever wrote them, and they cannot be compared as numbers without
        ''' parsing.
        ''' </summary>
        Public Property Memory As String
        Public Property FreeDiskSpace As String
        Public Property DocuProServerVersion As String
        Public Property DateStamp As DateTime?

    End Class

End Namespace
