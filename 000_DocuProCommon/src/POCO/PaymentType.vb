Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A way of paying a receipt (cash, check, charge, ...) and its flags.
    ''' </summary>
    Public Class PaymentType

        Public Property PaymentTypeID As Integer

        Public Property Name As String

        Public Property Reference As String

        Public Property ChargeDefault As Boolean

        Public Property DefaultRefund As Boolean

        Public Property IsRefundType As Boolean

        Public Property NegativeRevenue As Boolean

        Public Property NonChargeDefault As Boolean

        Public Property OnAccount As Boolean

        Public Property ReferenceRequired As Boolean

    End Class

End Namespace
