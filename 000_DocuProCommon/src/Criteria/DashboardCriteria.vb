Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters of the dashboard widget categories.
    ''' </summary>
    Public Class DashboardCriteria

        Public Property HasWorkflow As Boolean?

        Public Property HasErecording As Boolean?

        Public Property IncludeAllCategory As Boolean

    End Class

End Namespace
