' Holds one e-recording vendor's name, code, payment type, login and linked customer.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the eVendors table.
    ''' </summary>
    Public Class EVendorEntity

        Public Property EVendorID As Integer
        Public Property VendorName As String
        Public Property VendorCode As String
        Public Property PaymentType As String
        Public Property Username As String
        Public Property Password As String
        Public Property CustomerID As Integer?
        ''' <summary>
        ''' A plain Boolean, so it reads False unless set.
        ''' </summary>
        Public Property IsG2GVendor As Boolean

    End Class

End Namespace
