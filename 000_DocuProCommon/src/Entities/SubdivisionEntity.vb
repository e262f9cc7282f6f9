Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Subdivisions table.
    ''' </summary>
    Public Class SubdivisionEntity

        Public Property SubdivisionId As Integer
        Public Property Name As String
        Public Property Code As String
        ''' <summary>
        ''' Twp, Rge and Sec are plain strings with no link to a TownshipRangeSectionEntity row
        ''' here; CityId and JurisdictionId below are nullable, so a subdivision may have neither.
        ''' </summary>
        Public Property Twp As String
        Public Property Rge As String
        Public Property Sec As String
        Public Property Description As String
        Public Property CityId As Integer?
        Public Property Condo As Boolean?
        Public Property JurisdictionId As Integer?
        Public Property Notes As String

    End Class

End Namespace
