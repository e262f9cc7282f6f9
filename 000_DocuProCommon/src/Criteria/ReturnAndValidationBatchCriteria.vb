Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' The time window of the return and validation batch list.
    ''' </summary>
    Public Class ReturnAndValidationBatchCriteria

        Public Property StartDate As DateTime

        Public Property EndDate As DateTime

    End Class

End Namespace
