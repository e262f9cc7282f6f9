Namespace Domain
    ''' <summary>
    ''' One fee a document is expected to pay (IERecordDocument.ExpectedFees).
    ''' </summary>
    Public Class ExpectedFee
    End Class
End Namespace
