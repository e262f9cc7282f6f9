Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' A party of a document in the iDoc export.
    ''' </summary>
    Public Class DocumentParty

        Public Property PartyId As Integer

        Public Property DocumentID As Integer

        Public Property PartyName As String

        Public Property PartyType As Integer?

        Public Property SortOrder As Integer?

    End Class

End Namespace
