Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TemporaryERecordingDocumentFields table.
    ''' </summary>
    Public Class TemporaryERecordingDocumentFieldEntity

        Public Property TemporaryERecordingFieldID As Integer
        Public Property FieldValue As String
        Public Property SequenceNumber As Integer
        Public Property EPackageId As Integer
        Public Property ERecordingDocTempFieldID As Integer

        ''' <summary>
        ''' Overridable reference to a field type; nothing in this class assigns it, so it stays
        ''' Nothing until set, while ERecordingDocTempFieldID holds an Integer on its own.
        ''' </summary>
        Public Overridable Property ERecordingDocTempFieldTypeEntity As ERecordingDocTempFieldTypeEntity

    End Class

End Namespace
