Namespace DocuProCommon.Core.Factories

    ''' <summary>
    ''' The login and target of an upload: user name, password and address (host, optional ":port", then the remote folder).
    ''' </summary>
    Public Class FTPCredential

        Public Property Username As String

        Public Property Password As String

        Public Property Address As String

    End Class

End Namespace
