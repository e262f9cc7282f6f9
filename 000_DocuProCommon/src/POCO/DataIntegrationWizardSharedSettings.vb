Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The settings every data integration wizard run shares: department, instrument, files, folders and formats.
    ''' </summary>
    Public Class DataIntegrationWizardSharedSettings

        Public Property DepartmentId As Integer

        Public Property DepartmentName As String

        Public Property InstrumentId As Integer

        Public Property InstrumentName As String

        Public Property DefaultRecordDate As Date?

        Public Property Notes As String

        Public Property DataFile As String

        ''' <summary>The data file's delimiter; "vbtab" stands for the tab character.</summary>
        Public Property DataFileDelimiter As String

        Public Property DataFileHasHeaders As Boolean

        Public Property ImagesFolder As String

        Public Property ImageNameFormat As String

        ''' <summary>1: document-page names (hyphen); otherwise document.page names (period).</summary>
        Public Property ImageNameFormatId As Integer

        Public Property OutputFileFolder As String

    End Class

End Namespace
