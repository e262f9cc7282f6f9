Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' What a list of users is filtered on.
    ''' </summary>
    Public Class UserCriteria

        Public Property OnlyTrackingPrintsUsers As Boolean

    End Class

End Namespace
