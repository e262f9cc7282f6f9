Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One exported document: its own fields and those of its primary instrument, department and book type.
    ''' </summary>
    Public Class DocumentExportResult

        ''' <summary>
        ''' DocumentId is a non-nullable Integer and reads 0 until set. Most dates and numbers below
        ''' are nullable, so for them Nothing means no value.
        ''' </summary>
        Public Property DocumentId As Integer
        Public Property DocumentNumber As String
        ''' <summary>
        ''' Nothing in this class derives DocumentNumberPadded from DocumentNumber, so each must be
        ''' set on its own.
        ''' </summary>
        Public Property DocumentNumberPadded As String
        Public Property Pages As Integer?
        Public Property CreateDateTime As Date?
        Public Property Book As String
        Public Property Page As String
        Public Property VolCert As String
        Public Property InstrumentId As Integer?
        Public Property InstrumentName As String
        ''' <summary>
        ''' IsRestricted is a plain Boolean, so it reads False unless set.
        ''' </summary>
        Public Property IsRestricted As Boolean
        Public Property RecordDateTime As Date?
        Public Property DocumentDate As Date?
        Public Property ReturnTo As String
        Public Property ReturnAddressLine1 As String
        Public Property ReturnAddressLine2 As String
        Public Property ReturnCity As String
        Public Property ReturnState As String
        Public Property ReturnZip As String
        Public Property DateReturned As Date?
        Public Property ValidatedDate As Date?
        Public Property Notes As String
        Public Property UCCDescription As String
        Public Property FileNumber As String
        Public Property ReleasedBy As String
        Public Property BookTypeName As String
        Public Property DepartmentName As String
        Public Property FieldGroupID As Integer?
        Public Property Consideration As String
        Public Property ExpirationDate As Date?
        ''' <summary>
        ''' MortgageAmount is a Decimal, so an amount such as 1234.56 keeps its exact cents.
        ''' </summary>
        Public Property MortgageAmount As Decimal?
        ''' <summary>
        ''' Images, Parties, Legals, Assessors, Collaterals, Classes, Fees and NDRINParties have no
        ''' initializer and stay Nothing until assigned, so readers must check them for Nothing.
        ''' RelatedToDocuments, RelatedFromDocuments and CustomFields start as new empty objects.
        ''' </summary>
        Public Property Images As List(Of DocumentImage)
        ''' <summary>
        ''' The party, legal, assessor, collateral, custom-field, class and fee types come from the
        ''' iDocSync namespace, and the related-document types come from Export, so a change to
        ''' those types changes what this result carries.
        ''' </summary>
        Public Property Parties As List(Of DocuProCommon.iDocSync.DocumentParty)
        Public Property Legals As List(Of DocuProCommon.iDocSync.DocumentLegal)
        Public Property RelatedToDocuments As New List(Of DocuProCommon.Export.RelatedToDocument)
        Public Property RelatedFromDocuments As New List(Of DocuProCommon.Export.RelatedFromDocument)
        Public Property Assessors As List(Of DocuProCommon.iDocSync.DocumentAssessor)
        Public Property Collaterals As List(Of DocuProCommon.iDocSync.DocumentCollateral)
        ''' <summary>
        ''' CustomFields is one DocumentCustomFields object, not a list, and it is created with each
        ''' instance.
        ''' </summary>
        Public Property CustomFields As New DocuProCommon.iDocSync.DocumentCustomFields
        Public Property Classes As List(Of DocuProCommon.iDocSync.DocumentClass)
        Public Property Fees As List(Of DocuProCommon.iDocSync.DocumentFees)
        Public Property NDRINParties As List(Of NDRINParty)

    End Class

End Namespace
