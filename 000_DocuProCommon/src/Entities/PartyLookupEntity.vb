Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the PartyLookup table.
    ''' </summary>
    Public Class PartyLookupEntity

        Public Property PartyLookupId As Integer
        Public Property PartyName As String

    End Class

End Namespace
