Namespace DocuProCommon.POCO

    ''' <summary>
    ''' What reading a data-integration file found and did: its lines, duplicates, documents, added lookups and bad fields.
    ''' </summary>
    Public Class DataIntegrationWorkerReadFileResults

        Public Property Lines As New List(Of String)

        Public Property DuplicateLines As New List(Of StringIntegerContainer)

        Public Property Documents As New List(Of DataIntegrationWizardDocument)

        Public Property RecordCount As Integer

        Public Property AddedCities As New List(Of String)

        Public Property AddedSubdivisions As New List(Of String)

        Public Property AddedInstruments As New List(Of String)

        Public Property TruncatedFields As New List(Of DataIntegrationWizardTruncatedField)

        Public Property InvalidFields As New List(Of DataIntegrationWizardInvalidField)

    End Class

End Namespace
