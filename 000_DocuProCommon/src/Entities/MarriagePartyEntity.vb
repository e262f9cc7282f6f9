' Holds one party of a marriage license, linked to it by LicenseId. It covers current, alternate,
' previous, birth and maiden names, contact details, a residence and an alternate address, birth
' data, prior marriage details, education, race, ethnicity and proof of age.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageParties table.
    ''' </summary>
    Public Class MarriagePartyEntity

        Public Property PartyId As Integer
        Public Property LicenseId As Integer?
        ''' <summary>
        ''' A plain Integer, so an unset instance reads 0.
        ''' </summary>
        Public Property Type As Integer
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property MaidenName As String
        ''' <summary>
        ''' Kept as a string, so leading zeros and any dashes stay as entered.
        ''' </summary>
        Public Property Ssn As String
        Public Property Street As String
        Public Property City As String
        ''' <summary>
        ''' State is an Integer? while city and zip are strings; the same holds for AlternateState.
        ''' </summary>
        Public Property State As Integer?
        Public Property Zip As String
        ''' <summary>
        ''' Pob is numeric while Birthplace, BirthCity and BirthCounty are text; this class does not
        ''' keep them consistent.
        ''' </summary>
        Public Property Pob As Integer?
        Public Property Dob As DateTime?
        Public Property MarriageCount As Integer?
        Public Property DateEnded As DateTime?
        Public Property Education As Integer?
        Public Property College As Integer?
        Public Property PrevEndReasonId As Integer?
        Public Property RaceId As Integer?
        Public Property ProofTypeId As Integer?
        Public Property Birthplace As String
        Public Property CourtType As String
        Public Property PrevMarriageLocation As String
        Public Property County As String
        Public Property ProofDescription As String
        Public Property BirthName As String
        Public Property InCityLimits As Boolean?
        Public Property AlternateStreet As String
        Public Property AlternateCity As String
        Public Property AlternateState As Integer?
        Public Property AlternateZip As String
        Public Property AltInCityLimits As Boolean?
        Public Property AlternateCounty As String
        Public Property AltFirstName As String
        Public Property AltMiddleName As String
        Public Property AltLastName As String
        Public Property PrevFirstName As String
        Public Property PrevMiddleName As String
        Public Property PrevLastName As String
        Public Property HasFelonyConviction As Boolean
        Public Property FelonyLocation As String
        ''' <summary>
        ''' Text, unlike DateEnded, so a partial or approximate value can be kept; it is not parsed
        ''' here.
        ''' </summary>
        Public Property ApproximateEndDate As String
        Public Property BirthCity As String
        Public Property BirthCounty As String
        Public Property TelephoneNumber As String
        Public Property EmailAddress As String
        Public Property DivorcedLast30 As Boolean?
        Public Property EitherMarried As Boolean?
        Public Property DelinquentSupport As Boolean?
        Public Property RelatedToApplicant As Boolean?
        Public Property ProofAge As Integer?
        Public Property Suffix As String
        Public Property Gender As Integer?
        Public Property Classification As Integer?
        Public Property PreviousPartner As String
        Public Property IsFirstMarriage As Boolean?
        Public Property OtherNotMarried As Boolean?
        Public Property VoluntaryContribution As Boolean?
        Public Property PlaceOfBirthForeignState As String
        ''' <summary>
        ''' The ethnicity flags are separate Booleans, all False by default; nothing here stops
        ''' several from being True together, or one from being True alongside NotHispanic or
        ''' ChoseNotToAnswerEthnicity.
        ''' </summary>
        Public Property PuertoRican As Boolean
        Public Property OtherSpanish As Boolean
        Public Property Cuban As Boolean
        Public Property Mexican As Boolean
        ''' <summary>
        ''' Text rather than a flag, unlike its neighbours.
        ''' </summary>
        Public Property OtherHispanic As String
        Public Property NotHispanic As Boolean
        Public Property ChoseNotToAnswerEthnicity As Boolean

    End Class

End Namespace
