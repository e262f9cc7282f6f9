Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters of the book vault item and image lists.
    ''' </summary>
    Public Class BookVaultCriteria

        Public Property BookVaultID As Integer?

        Public Property IncludeInactive As Boolean

        Public Property IncludeRestricted As Boolean

        Public Property OnlyTopLevelItems As Boolean

        Public Property ParentIdFilter As Integer?

    End Class

End Namespace
