Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' The values of one event log entry to write.
    ''' </summary>
    Public Class EventLogArgs

        Public Property UserName As String

        ''' <summary>
        ''' The ids, the item type and both times are nullable. A value left unset stays Nothing
        ''' rather than becoming zero or a default date, so it can be told apart from a real value.
        ''' </summary>
        Public Property UserId As Integer?

        Public Property Details As String

        Public Property DueDateTime As DateTime?

        Public Property EntryDateTime As DateTime?

        Public Property ItemId As Integer?

        Public Property ItemType As Integer?

        Public Property Title As String

        Public Property Workstation As String

        Public Property WorkflowTaskId As Integer?

    End Class

End Namespace
