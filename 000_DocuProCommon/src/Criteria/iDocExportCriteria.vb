Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' The settings of one iDoc export or sync run.
    ''' </summary>
    Public Class iDocExportCriteria

        Public Property LastSyncDateTime As Date?

        Public Property EnableLogging As Boolean

    End Class

End Namespace
