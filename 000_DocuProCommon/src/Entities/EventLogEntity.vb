' Holds one event log entry: a title and details about an item given by ItemType and ItemId, with
' user, workstation, an optional workflow task and three separate times.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the EventLog table.
    ''' </summary>
    Public Class EventLogEntity

        Public Property EntryId As Integer
        ''' <summary>
        ''' Nullable, so an entry need not point at any item.
        ''' </summary>
        Public Property ItemType As Integer?
        Public Property ItemId As Integer?
        Public Property Title As String
        Public Property Details As String
        Public Property EventDateTime As DateTime?
        Public Property EntryDateTime As DateTime?
        Public Property DueDateTime As DateTime?
        Public Property UserId As Integer?
        Public Property Workstation As String
        Public Property WorkflowTaskId As Integer?

    End Class

End Namespace
