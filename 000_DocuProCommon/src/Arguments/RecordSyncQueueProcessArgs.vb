Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' One document or image of the record sync queue, ready to send: the queue row chosen for it, the ids of
    ''' all its queue rows and the document or image arguments.
    ''' </summary>
    Public Class RecordSyncQueueProcessArgs

        Public Property SyncQueueIdsForItem As List(Of Integer)

        Public Property DocumentArgs As DocumentArgs

        Public Property ImageArgs As ImageArgs

        Public Property SyncQueueRecord As Entities.RecordSyncQueueEntity

    End Class

End Namespace
