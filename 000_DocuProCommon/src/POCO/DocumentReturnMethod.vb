Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A way a recorded document is returned (mail, pick-up, ...).
    ''' </summary>
    Public Class DocumentReturnMethod

        Public Property ReturnMethodID As Integer
        Public Property ReturnMethodName As String
        Public Property PrintBatchReturnLabel As Boolean
        Public Property PrintReceiptReturnLabel As Boolean
        Public Property IsAssociatedWithSelectedSource As Boolean

    End Class

End Namespace
