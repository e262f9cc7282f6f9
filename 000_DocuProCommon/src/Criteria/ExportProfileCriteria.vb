Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' What a list of export profiles is filtered on and how its items read.
    ''' </summary>
    Public Class ExportProfileCriteria

        Public Property ExcludedWorkstation As String

        Public Property WorkstationFilter As String

        Public Property IncludeWorkstationNameInListItemText As Boolean

    End Class

End Namespace
