Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TemporaryERecordingDocumentFieldTypes table.
    ''' </summary>
    Public Class ERecordingDocTempFieldTypeEntity

        Public Property ERecordingDocTempFieldID As Integer
        Public Property FieldName As String

    End Class

End Namespace
