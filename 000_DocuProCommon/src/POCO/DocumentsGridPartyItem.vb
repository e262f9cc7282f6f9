Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One party of a document as the documents grid shows it.
    ''' </summary>
    Public Class DocumentsGridPartyItem

        Public Property DocumentId As Integer
        Public Property PartyType As Integer?
        Public Property PartyName As String
        Public Property SortOrder As Integer?

    End Class

End Namespace
