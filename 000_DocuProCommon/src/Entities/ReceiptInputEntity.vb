Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ReceiptInputs table.
    ''' </summary>
    Public Class ReceiptInputEntity

        Public Property ReceiptInputID As Integer
        Public Property ReceiptItemID As Integer?
        Public Property FeeInputID As Integer?
        Public Property Value As String

    End Class

End Namespace
