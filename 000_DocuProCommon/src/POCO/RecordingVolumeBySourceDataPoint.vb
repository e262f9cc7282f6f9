Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One point of the recording-volume-by-source chart: documents of a source on a day or hour.
    ''' </summary>
    Public Class RecordingVolumeBySourceDataPoint

        Public Property Source As String
        Public Property Argument As Date
        Public Property Label As String
        Public Property Value As Integer
        Public Property eRecordingVendorBreakdown As New List(Of RecordingVolumeBySourceERecordingBreakdown)

    End Class

End Namespace
