Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One recorded document as the recording-volume chart query reads it.
    ''' </summary>
    Public Class InitialRecordingVolumeBySourceDataPoint

        Public Property Source As String
        Public Property RecordDate As Date
        Public Property IsERecorded As Boolean
        Public Property ERecordingVendor As String

    End Class

End Namespace
