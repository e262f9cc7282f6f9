Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A document of a public-printing job with its page count and calculated fee.
    ''' </summary>
    Public Class PrintingDocument

        Public Property PagesToPrintCount As Integer

        Public Property PublicPrintingFeeAmount As Decimal

    End Class

End Namespace
