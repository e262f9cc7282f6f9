Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Finds the document a data-integration line updates.
    ''' </summary>
    Public Class DataIntegrationWizardDocumentCriteria

        Public Property DepartmentId As Integer
        Public Property DocumentNumber As String
        Public Property Book As String
        Public Property VolCert As String
        Public Property Page As String

    End Class

End Namespace
