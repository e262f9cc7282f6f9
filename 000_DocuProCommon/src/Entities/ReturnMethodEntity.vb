Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ReturnMethods table.
    ''' </summary>
    Public Class ReturnMethodEntity

        Public Property ReturnMethodID As Integer
        Public Property ReturnMethodName As String
        Public Property PrintBatchReturnLabel As Boolean
        Public Property PrintReceiptReturnLabel As Boolean

    End Class

End Namespace
