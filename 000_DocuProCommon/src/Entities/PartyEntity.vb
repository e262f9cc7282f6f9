Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Parties table.
    ''' </summary>
    Public Class PartyEntity

        Public Property PartyId As Integer
        Public Property PartyName As String
        Public Property DocumentId As Integer?
        Public Property PartyType As Integer?
        Public Property SortOrder As Integer?

    End Class

End Namespace
