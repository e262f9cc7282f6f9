' Holds one queued sync of a historical index listing or one of its images, with its item type,
' action and process, when it was stamped and last checked, and the response text.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the HistoricalIndexRecordSyncQueue  table.
    ''' </summary>
    Public Class HistoricalIndexRecordSyncQueueEntity

        Public Property RecordSyncID As Integer
        Public Property HistoricalIndexListingID As Integer
        Public Property HistoricalIndexImageID As Integer?
        Public Property TypeID As Integer
        Public Property ActionID As Integer
        Public Property ProcessID As Integer
        Public Property DateTimeStamp As DateTime
        Public Property LastCheckedDate As DateTime?
        Public Property ResponseMessage As String

        ''' <summary>
        ''' These navigation values are separate from TypeID, ActionID and ProcessID; this class
        ''' does not keep them in step.
        ''' </summary>
        Public Overridable Property SyncAction As SyncActionEntity
        Public Overridable Property SyncItemType As SyncItemTypeEntity
        Public Overridable Property SyncProcess As SyncProcessEntity

    End Class

End Namespace
