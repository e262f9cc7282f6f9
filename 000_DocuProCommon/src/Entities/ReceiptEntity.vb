Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Receipts table.
    ''' </summary>
    Public Class ReceiptEntity

        Public Property ReceiptId As Integer
        Public Property ReceiptNumber As String
        Public Property Type As String
        Public Property CustomerName As String
        Public Property CustomerAddressLine1 As String
        Public Property CustomerAddressLine2 As String
        Public Property CustomerCity As String
        Public Property CustomerState As String
        Public Property CustomerZip As String
        Public Property ReturnName As String
        Public Property ReturnAddressLine1 As String
        Public Property ReturnAddressLine2 As String
        Public Property ReturnCity As String
        Public Property ReturnState As String
        Public Property ReturnZip As String
        Public Property CustomerEmail As String
        Public Property CashDrawerId As Integer?
        Public Property UserId As Integer?
        Public Property ReceiptDateTime As DateTime?
        Public Property CustomerId As Integer?
        Public Property Memo As String
        Public Property Void As Boolean?
        Public Property Printed As Boolean?
        Public Property Changed As Boolean?
        Public Property CreateDateTime As DateTime?
        Public Property IsERecorded As Boolean?
        Public Property EVendorId As Integer?
        Public Property EPackageId As Integer?
        Public Property LastModDateTime As DateTime?

    End Class

End Namespace
