Namespace DocuProCommon.POCO.iDocMaster

    ''' <summary>
    ''' The database server and name of a county's iDoc database.
    ''' </summary>
    Public Class iDocCountyConnectionInfo

        Public Property DatabaseServer As String

        Public Property DatabaseName As String

    End Class

End Namespace
