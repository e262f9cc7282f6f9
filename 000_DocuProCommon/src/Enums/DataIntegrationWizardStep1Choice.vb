Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The data integration wizard's first step: what the run reads (images only, images with a data file, or a data file only).
    ''' The pieces of the wizard name each choice in their own words; the names of one choice share its value.
    ''' </summary>
    Public Enum DataIntegrationWizardStep1Choice
        ' Images only, matched against the documents already in the database.
        ImagesOnly = 0
        CurrentProcessor = 0
        ImagesOnlyCreateNew = 0
        RETRIEVE_DOCUMENTS_FROM_DOCUMENT_PRO = 0
        ' Images with a data file, matched against the data file's documents.
        ImagesAndData = 1
        DataAndImages = 1
        DataExchangeProcessor = 1
        ImagesAndDataOrOnlyDataFile = 1
        RETRIEVE_DOCUMENTS_FROM_DATA_FILE = 1
        AttachImagesToExistingDocumentsInSourceFileAndAsNewDocuments = 1
        ' A data file only.
        DataOnly = 2
    End Enum

End Namespace
