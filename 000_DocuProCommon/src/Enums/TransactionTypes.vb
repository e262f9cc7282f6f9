Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Transactions.TransactionType texts. Not an enum: the code reads a member's ToString as the stored text,
    ''' and change rows are stored as "Change" (the text the receipt payment summary looks for).
    ''' </summary>
    Public NotInheritable Class TransactionTypes

        Public Const TRANSACTION_CHANGE As String = "Change"

    End Class

End Namespace
