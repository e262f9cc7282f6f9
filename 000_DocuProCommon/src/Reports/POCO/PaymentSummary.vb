Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' The fee, received and change totals of a receipt.
    ''' </summary>
    Public Class PaymentSummary

        Public Property Fees As Decimal

        Public Property Received As Decimal

        Public Property Change As Decimal

    End Class

End Namespace
