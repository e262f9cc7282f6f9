Imports DocuProCommon.Enums

Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The data integration wizard's choices: its two steps, the shared settings and the mapped fields of the data file.
    ''' </summary>
    Public Class DataIntegrationWizardData

        Public Property Step1Choice As DataIntegrationWizardStep1Choice

        Public Property Step2Choice As DataIntegrationWizardStep2Choice

        Public Property SharedSettings As New DataIntegrationWizardSharedSettings

        Public Property MappedFieldSettings As New DataIntegrationWizardMappedFieldSettings

    End Class

End Namespace
