Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the PrintQueue table.
    ''' </summary>
    Public Class PrintQueueEntity

        Public Property PrintQueueID As Integer
        Public Property Workstation As String
        Public Property ConfirmationName As String
        Public Property PrintQueueStatusID As Integer?
        Public Property UserID As Integer?
        Public Property Notes As String
        Public Property SubmittedDate As DateTime?
        Public Property SubmittedByID As Integer?
        Public Property ReceiptID As Integer?
        Public Property SelfCheckout As Boolean

        Public Overridable Property PrintQueueItems As ICollection(Of PrintQueueItemEntity) = New List(Of PrintQueueItemEntity)

    End Class

End Namespace
