Namespace DocuProCommon

    ''' <summary>
    ''' Transaction type names as text, as the Transactions.TransactionType column holds them.
    ''' </summary>
    Public NotInheritable Class TransactionTypes

        Public Const Change As String = "Change"

    End Class

End Namespace
