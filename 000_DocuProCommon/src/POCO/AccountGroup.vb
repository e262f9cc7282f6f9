Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A report group of revenue accounts with its accounts.
    ''' </summary>
    Public Class AccountGroup

        Public Property AccountGroupId As Integer

        Public Property Description As String

        Public Property ReportName As String

        Public Property SortOrder As Integer?

        Public Property AssociatedRevenueAccounts As List(Of AccountLite) = New List(Of AccountLite)

    End Class

End Namespace
