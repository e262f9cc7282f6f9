Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the PT55PartyNames table.
    ''' </summary>
    Public Class Pt55PartyNameEntity

        Public Property Pt55PartyNameId As Integer
        Public Property Pt55Id As Integer?
        Public Property PartyName As String

    End Class

End Namespace
