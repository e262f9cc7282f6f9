Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One row of the grantor/grantee export: a document and one of its grantor or grantee names.
    ''' </summary>
    Public Class GrantorGranteeExport

        Public Property DocumentId As Integer

        Public Property DocumentNumber As String

        Public Property InstrumentName As String

        Public Property RecordDateTime As Date?

        Public Property PartyName As String

        Public Property PartyType As String

    End Class

End Namespace
