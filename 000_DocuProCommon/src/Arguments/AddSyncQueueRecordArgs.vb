Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' A record to add to the record sync queue.
    ''' </summary>
    Public Class AddSyncQueueRecordArgs

        Public Property QueueRecord As Entities.RecordSyncQueueEntity

    End Class

End Namespace
