Imports DocuProCommon.Enums

Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A data-integration value its database column cannot hold (such as a number out of range).
    ''' </summary>
    Public Class DataIntegrationWizardInvalidField

        Public Property DocumentProField As DataIntegrationWizardDocumentProFields

        Public Property DocumentNumber As String

        Public Property FieldValue As String

    End Class

End Namespace
