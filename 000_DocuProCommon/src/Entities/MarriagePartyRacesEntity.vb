Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriagePartyRaces table.
    ''' </summary>
    Public Class MarriagePartyRacesEntity

        Public Property MarriagePartyRaceID As Integer
        Public Property PartyID As Integer
        Public Property RaceID As Integer
        Public Property AdditionalRaceText As String

        Public Overridable Property PartyEntity As MarriagePartyEntity
        Public Overridable Property RaceEntity As MarriageRaceEntity

    End Class

End Namespace
