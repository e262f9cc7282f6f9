Imports DocuProCommon.Enums

Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A data-integration value longer than its database column.
    ''' </summary>
    Public Class DataIntegrationWizardTruncatedField

        Public Property DocumentProField As DataIntegrationWizardDocumentProFields

        Public Property DocumentNumber As String

        Public Property FieldValue As String

        Public Property MaxLength As Integer

    End Class

End Namespace
