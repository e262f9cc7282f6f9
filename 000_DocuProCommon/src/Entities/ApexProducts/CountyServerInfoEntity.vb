Namespace DocuProCommon.Entities.ApexProducts

    ''' <summary>
    ''' A row of CountyServerInfo in the products and customers database; CountyServerInfoEntityMap maps it.
    ''' </summary>
    Public Class CountyServerInfoEntity
        Public Property Id As Long
        Public Property CountyId As Integer
        Public Property SQLServerName As String
        Public Property SQLServerVersion As String
        Public Property OS As String
        Public Property DPServerVersion As String
        Public Property Memory As String
        Public Property CPU As String
        Public Property FreeDiskSpace As String
        Public Property LastRunDateTime As DateTime
        Public Property ServerName As String
        Public Property ServerIP As String
    End Class

End Namespace
