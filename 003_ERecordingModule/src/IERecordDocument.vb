''' <summary>
''' Gathers everything about one document in an e-recording package: parties (grantors, grantees,
''' return-to), money (considerations, taxes, expected fees, fee inputs), property data (legals,
''' assessor numbers), related documents, the endorsement and the embedded file. Most collections
''' are List types, but RelatedDocuments is only IEnumerable. IsApproved is nullable, so approval
''' can be left unset. Validation and disposal come from IEntityBase and IDisposable.
''' </summary>
Public Interface IERecordDocument
    Inherits IEntityBase, IDisposable
    Property Id As Integer
    Property Sequence As Integer
    Property Code As String
    Property InstrumentCode As String

    Property Grantors As List(Of IDocumentParty)
    Property Grantees As List(Of IDocumentParty)

    Property ReturnTo As IParty

    Property Consideration As Nullable(Of Decimal)
    Property MortgageConsideration As Nullable(Of Decimal)

    Property Taxes As IDocumentTaxes
    Property Legals As ILegal

    Property RelatedDocuments As IEnumerable(Of IRelatedDocument)

    Property RecordingEndorsement As IRecordingEndorsement

    Property AssessorNumbers As List(Of IAssessorNumber)

    Property ActionItems As List(Of IActionItem)

    Property EmbeddedFile As IEmbeddedFile

    Property IsApproved As Nullable(Of Boolean)

    Property DepartmentFromPackage As Nullable(Of Int32)

    Property ExpectedFeesTotal As Nullable(Of Decimal)


    Property ExpectedFees As List(Of Domain.ExpectedFee)

    ReadOnly Property PublicTrustTaxAmount As Decimal

    Property PriaFeeInputs As List(Of IDocumentFeeInput)

End Interface
