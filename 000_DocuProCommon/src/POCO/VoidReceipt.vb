Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The number and type of a receipt about to be voided.
    ''' </summary>
    Public Class VoidReceipt

        Public Property ReceiptNumber As String

        Public Property Type As String

    End Class

End Namespace
