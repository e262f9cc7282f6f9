Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ReceiptItemReturnTos table.
    ''' </summary>
    Public Class ReceiptItemReturnToEntity

        Public Property ReceiptItemReturnToID As Integer
        Public Property ReceiptItemID As Integer?
        Public Property Name As String
        Public Property Address1 As String
        Public Property Address2 As String
        Public Property City As String
        Public Property State As String
        Public Property Zip As String
        Public Property Source As String
        Public Property ReturnMethod As String

    End Class

End Namespace
