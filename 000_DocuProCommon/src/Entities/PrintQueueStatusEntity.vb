Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the PrintQueueStatus table.
    ''' </summary>
    Public Class PrintQueueStatusEntity

        Public Property PrintQueueStatusID As Integer
        Public Property Description As String

    End Class

End Namespace
