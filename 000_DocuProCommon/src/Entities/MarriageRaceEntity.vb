Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageRaces table.
    ''' </summary>
    Public Class MarriageRaceEntity

        Public Property RaceID As Integer
        Public Property Race As String
        Public Property Active As Boolean?
        Public Property AdditionalRace As Boolean
        Public Property ExportValue As Integer?
        Public Property SortOrder As Integer

    End Class

End Namespace
