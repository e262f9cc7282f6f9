Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Selects the legals of some documents, optionally only those from a sort order on.
    ''' </summary>
    Public Class LegalsCriteria

        Public Property DocumentIdFilter As List(Of Integer)

        Public Property MinSortOrder As Integer?

    End Class

End Namespace
