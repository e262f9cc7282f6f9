Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The data file's columns the data integration wizard maps to database fields.
    ''' </summary>
    Public Class DataIntegrationWizardMappedFieldSettings

        Public Property MappedFields As New List(Of DataIntegrationWizardMappedField)

    End Class

End Namespace
