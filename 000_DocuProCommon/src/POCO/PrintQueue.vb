Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A print queue (a cart of documents to print) with its items.
    ''' </summary>
    Public Class PrintQueue

        Public Property PrintQueueID As Integer

        Public Property PrintQueueStatusID As Integer?

        Public Property UserID As Integer?

        Public Property Workstation As String

        Public Property ConfirmationName As String

        Public Property Notes As String

        Public Property ReceiptID As Integer?

        Public Property SubmittedByID As Integer?

        Public Property SubmittedDate As Date?

        Public Property PrintQueueItems As IEnumerable(Of PrintQueueItem) = New List(Of PrintQueueItem)

    End Class

End Namespace
