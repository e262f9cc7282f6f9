Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One column of a data-integration file (by its index in the line) and the database field it fills.
    ''' </summary>
    Public Class DataIntegrationWizardMappedField

        Public Property MappedDocumentProField As DocumentProField

        Public Property FieldIndex As Integer

    End Class

End Namespace
