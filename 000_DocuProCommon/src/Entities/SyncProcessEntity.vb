Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the SyncProcesses table.
    ''' </summary>
    Public Class SyncProcessEntity

        Public Property ProcessID As Integer
        Public Property Name As String

    End Class

End Namespace
