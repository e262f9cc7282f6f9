Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters of the customer drop-down list.
    ''' </summary>
    Public Class CustomerCriteria

        Public Property IncludeInactiveCustomers As Boolean

        Public Property OnlyCreditOrDebitCustomers As Boolean

        Public Property OnlyCashCustomers As Boolean

        Public Property CustomerGroupFilter As Integer?

    End Class

End Namespace
