Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A title lien as the lien list shows it.
    ''' </summary>
    Public Class Lien

        Public Property DocumentId As Integer?

        Public Property LienId As Integer

        Public Property Released As Boolean

        Public Property TerminationDocumentId As Integer?

    End Class

End Namespace
