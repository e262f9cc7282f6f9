Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' The settings of one iDoc export or sync run.
    ''' </summary>
    Public Class iDocExportCriteria

        Public Property LastSyncDateTime As Date?

    End Class

End Namespace
