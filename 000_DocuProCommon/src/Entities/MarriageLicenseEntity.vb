' Holds one marriage license row: its number; issuing, ceremony, residence and mail-to details;
' dates from application through recording; waivers; and links by id to a document, a receipt and
' a recorded document.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageLicenses table.
    ''' </summary>
    Public Class MarriageLicenseEntity

        Public Property LicenseID As Integer
        Public Property LicenseNumber As String
        Public Property IssuedByTitle As String
        Public Property IssuedByCounty As String
        ''' <summary>
        ''' Plain text here, not a lookup id; nothing in this class checks it against a list of
        ''' ceremony types.
        ''' </summary>
        Public Property CeremonyType As String
        Public Property MaritalStatus As String
        Public Property HowRelated As String
        Public Property CeremonyCity As String
        Public Property CeremonyCounty As String
        Public Property ReturnedByTitle As String
        Public Property ResidenceStreet As String
        Public Property ResidenceCity As String
        Public Property ResidenceZip As String
        Public Property MarriageLocation As String
        Public Property RecordedByTitle As String
        Public Property MailToStreet As String
        Public Property MailToCity As String
        Public Property MailToZip As String
        Public Property CeremonyPerformedBy As String
        Public Property MOMSApplicationID As String
        Public Property MasterControlNumber As String
        Public Property ContactEmailAddress As String
        ''' <summary>
        ''' Each date is its own nullable column, and nothing here orders them, so an issue date
        ''' before the application date is not rejected.
        ''' </summary>
        Public Property ApplicationDate As DateTime?
        Public Property MarriageDate As DateTime?
        Public Property IssuedBy As String
        Public Property PrintStats As Boolean?
        ''' <summary>
        ''' Plain nullable ids with no navigation properties, so related rows must be loaded
        ''' separately.
        ''' </summary>
        Public Property DocumentID As Integer?
        Public Property ReceiptID As Integer?
        Public Property AreApplicantsRelated As Boolean?
        Public Property RecordedDocID As Integer?
        Public Property CeremonyState As String
        Public Property ReturnedDate As DateTime?
        Public Property ReturnedBy As String
        Public Property ResidenceState As String
        Public Property HadCounseling As Boolean?
        Public Property IssueDate As DateTime?
        Public Property RecordedDate As DateTime?
        Public Property RecordedBy As String
        Public Property MailToState As String
        Public Property MarriageType As String
        ''' <summary>
        ''' The two waivers are separate Boolean? values and may both be set.
        ''' </summary>
        Public Property FiveDayWaiver As Boolean?
        Public Property ThreeDayWaiver As Boolean?
        Public Property IsResident As Boolean?
        Public Property LastModDateTime As DateTime?
        Public Property MarriageNotes As String

    End Class

End Namespace
