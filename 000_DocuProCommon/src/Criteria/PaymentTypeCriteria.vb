Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Selects payment types: only refund types, and whether on-account types are included.
    ''' </summary>
    Public Class PaymentTypeCriteria

        Public Property OnlyIncludeFlaggedAsRefund As Boolean

        Public Property IncludeOnAccountTypes As Boolean

    End Class

End Namespace
