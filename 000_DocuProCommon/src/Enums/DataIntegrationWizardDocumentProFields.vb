Imports System.ComponentModel

Namespace DocuProCommon.Enums

    ''' <summary>
    ''' A field of the recording database that a column of a data-integration file can be mapped to (None: not mapped).
    ''' GRANTOR and GRANTEE are the names the party setter uses for GrantorName and GranteeName and share their values.
    ''' </summary>
    Public Enum DataIntegrationWizardDocumentProFields
        <Description("None")> None = 0
        <Description("Book")> Book = 1
        <Description("Page")> Page = 2
        <Description("Alternate Text")> AlternateText = 3
        <Description("City Name")> CityName = 4
        <Description("Clerk File Number")> ClerkFileNumber = 5
        <Description("Consecutive Number")> ConsecutiveNumber = 6
        <Description("Date Recorded")> DateRecorded = 7
        <Description("Docket Number")> DocketNumber = 8
        <Description("Docket Page")> DocketPage = 9
        <Description("Document Number")> DocumentNumber = 10
        <Description("Grantor Name")> GrantorName = 11
        <Description("Grantor Name")> GRANTOR = 11
        <Description("Grantee Name")> GranteeName = 12
        <Description("Grantee Name")> GRANTEE = 12
        <Description("Image Path")> ImagePath = 13
        <Description("Instrument Type")> InstrumentType = 14
        <Description("Instrument Type Code")> InstrumentTypeCode = 15
        <Description("Notes")> Notes = 16
        <Description("Page Number")> PageNumber = 17
        <Description("Quarter Section")> QuarterSection = 18
        <Description("Range")> Range = 19
        <Description("Record Number")> RecordNumber = 20
        <Description("Section")> Section = 21
        <Description("Sixteenth Section")> SixteenthSection = 22
        <Description("Sort Order")> SortOrder = 23
        <Description("Subdivision Name")> SubdivisionName = 24
        <Description("Suit Number")> SuitNumber = 25
        <Description("Township")> Township = 26
        <Description("Volume Number")> VolumeNumber = 27
        <Description("Volume Type")> VolumeType = 28
    End Enum

End Namespace
