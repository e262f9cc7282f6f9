Namespace DocuProCommon.POCO

    ''' <summary>
    ''' An e-mail address with the text a list shows for it.
    ''' </summary>
    Public Class EmailAddress

        Public Property DisplayText As String

        Public Property EmailAddress As String

    End Class

End Namespace
