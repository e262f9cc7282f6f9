Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the RecordSyncQueue table.
    ''' </summary>
    Public Class RecordSyncQueueEntity

        ''' <summary>The TypeID of a queue row for a document's data (SyncItemTypes.Document).</summary>
        Public Const RecordSyncQueueTypeDocumentMetaDataTypeId As Integer = 1
        ''' <summary>The TypeID of a queue row for an image (SyncItemTypes.Image).</summary>
        Public Const RecordSyncQueueTypeImageTypeId As Integer = 2

        Public Property RecordSyncID As Integer
        Public Property DocumentID As Integer
        Public Property ImageID As Integer?
        Public Property DocumentNumber As String
        Public Property DepartmentName As String
        Public Property TypeID As Integer
        Public Property ActionID As Integer
        Public Property ProcessID As Integer
        Public Property DateTimeStamp As DateTime
        Public Property LastCheckedDate As DateTime?
        Public Property ResponseMessage As String

    End Class

End Namespace
