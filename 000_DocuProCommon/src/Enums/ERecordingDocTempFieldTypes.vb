Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The rows of TemporaryERecordingDocumentFieldTypes: the value is ERecordingDocTempFieldID.
    ''' </summary>
    Public Enum ERecordingDocTempFieldTypes
        InternalNotes = 1
    End Enum

End Namespace
