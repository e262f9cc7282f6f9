Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Selects a state by id and/or abbreviation.
    ''' </summary>
    Public Class StateCriteria

        Public Property StateId As Integer?

        Public Property StateAbbreviation As String

    End Class

End Namespace
