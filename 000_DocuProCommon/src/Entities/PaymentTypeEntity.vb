Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the PaymentTypes table.
    ''' </summary>
    Public Class PaymentTypeEntity

        Public Property PaymentTypeID As Integer
        Public Property Name As String
        Public Property Reference As String
        Public Property AccountNumber As String
        Public Property OnAccount As Boolean?
        Public Property ReferenceRequired As Boolean?
        Public Property ChargeDefault As Boolean?
        Public Property NonChargeDefault As Boolean?
        Public Property IsRefund As Boolean?
        Public Property DefaultRefund As Boolean?
        Public Property NegativeRevenue As Boolean?

    End Class

End Namespace
