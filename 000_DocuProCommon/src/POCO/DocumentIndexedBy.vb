Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The user who indexed a document (from its event log).
    ''' </summary>
    Public Class DocumentIndexedBy

        Public Property DocumentId As Integer
        Public Property IndexedByUsername As String

    End Class

End Namespace
