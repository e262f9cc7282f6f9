Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The data integration wizard's second step: what the run does with what it read.
    ''' The pieces of the wizard name each action in their own words; the names of one action share its value.
    ''' </summary>
    Public Enum DataIntegrationWizardStep2Choice
        ' Analyse only: nothing is written to the database.
        Analyze = 0
        AnalyzeData = 0
        AnalyzeImagesAndData = 0
        AnalyzeImagesOnly = 0
        AnalyzeOnly = 0
        ANALYZE_THE_IMAGES = 0
        SkipData = 0
        StartCreateData = 0
        ValidateData = 0
        ' Create new documents.
        Create = 1
        CreateDocuments = 1
        CreateNewDocument = 1
        CreateNewDocuments = 1
        CreateNewFromDataAndImages = 1
        CREATE_NEW_KCD_AND_LOAD_DOCUMENTS_AND_IMAGES = 1
        StartCreateBaseline = 1
        ' Update existing documents.
        Update = 2
        UpdateData = 2
        UpdateExistingDocument = 2
        UpdateExistingDocuments = 2
        StartUpdateData = 2
        ' Delete existing documents with their images.
        Delete = 3
        DeleteDocuments = 3
        DeleteExistingDocuments = 3
        DeleteExistingDocumentsImagesOnly = 3
        StartDeleteData = 3
        UpdateExistingDocumentsLegals = 3
        ' Attach images to the pages of existing documents.
        Attach = 4
        AttachImageToPage = 4
        AttachToExistingDocumentsImagesOnly = 4
        ATTACH_IMAGES_TO_EXISTING_KCD = 4
        OverwritePages = 4
        ' Map the data file's columns to fields.
        AutoDetectFieldMapping = 5
    End Enum

End Namespace
