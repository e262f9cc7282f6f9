Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A revenue account as the screens edit it.
    ''' </summary>
    Public Class Account

        Public Property AccountId As Integer

        Public Property AccountNumber As String

        Public Property RevenueAccountType As Integer?

        Public Property Name As String

        Public Property SortOrder As Integer?

        Public Property Active As Boolean?

        Public Property AccountGroupId As Integer?

    End Class

End Namespace
