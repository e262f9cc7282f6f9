Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of EventLog in the iDoc county database; EventLogEntityMap maps it.
    ''' </summary>
    Public Class EventLogEntity
        Public Property EventId As Integer
        Public Property EventDate As DateTime?
        Public Property EventTime As String
        Public Property Type As String
        Public Property Description As String
        Public Property Message As String
        Public Property EventUser As String
    End Class

End Namespace
