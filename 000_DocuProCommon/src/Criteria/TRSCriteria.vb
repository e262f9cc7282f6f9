Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters the TRS grid by township and range; a blank filter selects all.
    ''' </summary>
    Public Class TRSCriteria

        Public Property TownshipFilter As String

        Public Property RangeFilter As String

    End Class

End Namespace
