Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' The range, departments and step (days or hours) of the recording-volume-by-source chart.
    ''' </summary>
    Public Class RecordingVolumeBySourceCriteria

        Public Property DepartmentIds As New List(Of Integer)
        Public Property StartDate As Date
        Public Property EndDate As Date
        Public Property IsHourly As Boolean

    End Class

End Namespace
