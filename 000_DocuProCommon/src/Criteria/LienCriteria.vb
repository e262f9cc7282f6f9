Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters of the title lien list.
    ''' </summary>
    Public Class LienCriteria

        Public Property TerminationDocumentId As Integer?

        Public Property Released As Boolean?

    End Class

End Namespace
