Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Selects a marriage race by id and/or text.
    ''' </summary>
    Public Class MarriageRaceCriteria

        Public Property MarriageRaceId As Integer?

        Public Property RaceDescription As String

    End Class

End Namespace
