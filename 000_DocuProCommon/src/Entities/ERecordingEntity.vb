Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the eRecording table.
    ''' </summary>
    Public Class ERecordingEntity

        Public Property ERecordingId As Integer
        Public Property DocumentID As Integer?
        Public Property DocumentGUID As String

    End Class

End Namespace
