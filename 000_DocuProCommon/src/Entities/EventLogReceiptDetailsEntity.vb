' Holds one field's old and new value within an event log entry, tied to the entry, the field and
' a receipt item by nullable ids.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the EventLogReceiptDetails table.
    ''' </summary>
    Public Class EventLogReceiptDetailsEntity

        Public Property DetailID As Integer
        Public Property OldValue As String
        Public Property NewValue As String
        Public Property EntryID As Integer?
        Public Property FieldID As Integer?
        Public Property ReceiptItemID As Integer?

    End Class

End Namespace
