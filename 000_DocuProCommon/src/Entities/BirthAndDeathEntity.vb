Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the BirthAndDeath table.
    ''' </summary>
    Public Class BirthAndDeathEntity

        Public Property BirthDeathID As Integer
        Public Property Mother As String
        Public Property Father As String
        Public Property Gender As String
        Public Property SSN As String
        Public Property CityBirth As String
        Public Property CountyBirth As String
        Public Property RecordType As String
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property PlaceOfDeath As String
        Public Property Cemetery As String
        Public Property Plot As String
        Public Property Informant As String
        Public Property Suffix As String
        Public Property MaritalStatusID As Integer
        Public Property SurvivingSpouseName As String
        Public Property DocumentID As Integer?
        Public Property BirthDate As DateTime?
        Public Property DeathDate As DateTime?

        Public Overridable Property MaritalStatusEntity As MaritalStatusEntity

    End Class

End Namespace
