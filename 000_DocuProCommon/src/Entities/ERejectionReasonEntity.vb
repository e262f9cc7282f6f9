Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the eRejectionReasons table.
    ''' </summary>
    Public Class ERejectionReasonEntity

        Public Property ERejectionReasonId As Integer
        Public Property Reason As String
        Public Property SortOrder As Integer?
        Public Property Active As Boolean?

    End Class

End Namespace
