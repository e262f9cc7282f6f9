Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters of the revenue account lists.
    ''' </summary>
    Public Class AccountCriteria

        Public Property IncludeInactive As Boolean?

        Public Property RevenueAccountTypeFilter As Integer?

        Public Property IncludeAccountGroupInName As Boolean

        Public Property AccountGroupID As Integer?

    End Class

End Namespace
