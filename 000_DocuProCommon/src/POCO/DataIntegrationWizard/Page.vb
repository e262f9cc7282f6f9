Namespace DocuProCommon.POCO.DataIntegrationWizard

    ''' <summary>
    ''' One image file of a document read from an image folder, and what the run decided for it.
    ''' </summary>
    Public Class Page

        Public Property PageNumber As Integer

        Public Property FileName As String

        Public Property FullFileName As String

        Public Property AddToDocumentPro As Boolean

        Public Property ValidFileFormat As Boolean

        Public Property IsDuplicatedInSource As Boolean

        Public Property FoundInDocumentPro As Boolean

        Public Property DocumentFoundInDataFile As Boolean

        Public Property IsNonSequential As Boolean

    End Class

End Namespace
