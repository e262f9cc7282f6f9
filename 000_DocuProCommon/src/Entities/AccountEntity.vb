Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Accounts table.
    ''' </summary>
    Public Class AccountEntity

        Public Property AccountId As Integer
        Public Property Name As String
        Public Property AccountNumber As String
        Public Property Active As Boolean?
        Public Property SortOrder As Integer?
        Public Property AccountType As Integer?
        Public Property GroupId As Integer?

    End Class

End Namespace
