Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Which state to look up: by abbreviation, by id, or both.
    ''' </summary>
    Public Class StateCriteria

        Public Property StateAbbreviation As String

        Public Property StateId As Integer?

    End Class

End Namespace
