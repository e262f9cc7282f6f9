Namespace DocuProCommon.POCO

    ''' <summary>
    ''' An e-recording vendor (submitter) with the customer it is charged to.
    ''' </summary>
    Public Class EVendor

        Public Property EVendorID As Integer

        Public Property CustomerID As Integer?

        Public Property CustomerName As String

        Public Property VendorCode As String

        Public Property VendorName As String

        Public Property Username As String

        Public Property Password As String

        Public Property RetypePassword As String

        Public Property PaymentType As String

        Public Property IsG2GVendor As Boolean

    End Class

End Namespace
