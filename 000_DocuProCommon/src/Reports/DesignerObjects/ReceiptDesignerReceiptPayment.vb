Namespace DocuProCommon.Reports.DesignerObjects

    ''' <summary>
    ''' One payment line of the printed receipt: type, reference and amount as currency text.
    ''' </summary>
    Public Class ReceiptDesignerReceiptPayment

        Public Property PaymentType As String

        Public Property PaymentReferenceNumber As String

        Public Property PaymentAmount As String

    End Class

End Namespace
