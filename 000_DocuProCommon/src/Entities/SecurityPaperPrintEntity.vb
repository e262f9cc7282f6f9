Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the SecurityPaperPrints table.
    ''' </summary>
    Public Class SecurityPaperPrintEntity

        Public Property Id As Integer
        Public Property ItemId As Integer
        Public Property TypeId As Integer?
        Public Property IssuedById As Integer?
        Public Property ReceiptId As Integer?
        Public Property Workstation As String
        Public Property SerialNumber As String
        Public Property IssuedTo As String
        Public Property Relationship As String
        ''' <summary>
        ''' Void is a nullable Boolean with three states, True, False and Nothing, so callers
        ''' testing for a void print must decide how Nothing is treated; VoidReason is separate free
        ''' text.
        ''' </summary>
        Public Property Void As Boolean?
        Public Property VoidReason As String
        Public Property PrintDateTime As DateTime?

    End Class

End Namespace
