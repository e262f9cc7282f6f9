Namespace DocuProCommon.POCO

    ''' <summary>
    ''' Documents of one e-recording vendor within a recording-volume chart point.
    ''' </summary>
    Public Class RecordingVolumeBySourceERecordingBreakdown

        Public Property VendorName As String
        Public Property DocumentCount As Integer

    End Class

End Namespace
