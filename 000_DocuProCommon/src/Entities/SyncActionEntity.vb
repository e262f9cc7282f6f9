Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the SyncActions table.
    ''' </summary>
    Public Class SyncActionEntity

        Public Property ActionID As Integer
        Public Property ActionDescription As String

    End Class

End Namespace
