Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters of the e-recording rejection reason list.
    ''' </summary>
    Public Class ERejectionReasonCriteria

        Public Property IncludeInactive As Boolean

    End Class

End Namespace
