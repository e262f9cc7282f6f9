Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A party (grantor or grantee name) of a document.
    ''' </summary>
    Public Class Party

        Public Property DocumentId As Integer

        Public Property PartyName As String

    End Class

End Namespace
