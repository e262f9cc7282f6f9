Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters receipt transactions by date range, cash drawer, receipt number range, revenue accounts, user and
    ''' whether they affect cash. The account lists must not be Nothing; an empty include list means all accounts.
    ''' </summary>
    Public Class TransactionCriteria

        Public Property AffectsCashFilter As Boolean?

        Public Property BeginDate As Date?

        Public Property EndDate As Date?

        Public Property CashDrawerFilter As Integer?

        Public Property ReceiptNumberRangeBegin As String

        Public Property ReceiptNumberRangeEnd As String

        Public Property RevenueAccountFilters As List(Of Integer) = New List(Of Integer)

        Public Property RevenueAccountsToExclude As List(Of Integer) = New List(Of Integer)

        Public Property UserIdFilter As Integer?

    End Class

End Namespace
