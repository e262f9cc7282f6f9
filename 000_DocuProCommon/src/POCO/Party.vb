Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One party (grantor or grantee) of a document.
    ''' </summary>
    Public Class Party

        Public Property DocumentId As Integer
        Public Property PartyId As Integer
        Public Property PartyType As Integer?
        Public Property PartyName As String
        Public Property SortOrder As Integer?

    End Class

End Namespace
