Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One document (or some of its pages) in a print queue.
    ''' </summary>
    Public Class PrintQueueItem

        Public Property PrintQueueItemID As Integer

        Public Property PrintQueueID As Integer?

        Public Property DocumentID As Integer?

        Public Property Description As String

        Public Property Pages As String

        Public Property NumberOfPages As Integer?

        Public Property Amount As Decimal?

        Public Property RequiresCertification As Boolean?

        Public Property DateStamp As Date?

        Public Property Printed As Boolean?

    End Class

End Namespace
