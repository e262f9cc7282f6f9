Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' A document of the iDoc export while its details are gathered.
    ''' </summary>
    Public Class iDocEportTemporaryDocumentResult

        ''' <summary>
        ''' Has the same scalar fields as Document, with the same names, types and order, so each
        ''' value can be copied across one for one.
        ''' </summary>
        Public Property DocumentId As Integer

        Public Property Number As String

        Public Property RecordDateTime As DateTime?

        Public Property DocumentDate As DateTime?

        Public Property Pages As Integer?

        Public Property ReturnTo As String

        Public Property ReturnAddress1 As String

        Public Property ReturnAddress2 As String

        Public Property ReturnCity As String

        Public Property ReturnState As String

        Public Property ReturnZip As String

        Public Property ReturnDate As DateTime?

        Public Property Restricted As Boolean?

        Public Property ValidatedDate As DateTime?

        Public Property Notes As String

        Public Property Consideration As Decimal?

        Public Property Description As String

        Public Property FileNumber As String

        Public Property ReleasedBy As String

        Public Property ExpirationDate As DateTime?

        Public Property MortgageAmount As Decimal?

        Public Property InstrumentId As Integer?

        Public Property InstrumentName As String

        Public Property IsInstrumentRestricted As Boolean?

        Public Property Book As String

        Public Property Page As String

        Public Property BookType As String

        Public Property Department As String

        Public Property Type As String

        Public Property VolCert As String

        ''' <summary>
        ''' These three have no counterpart on Document. FieldGroupID is nullable, like
        ''' DocumentCustomFieldsField.FieldGroupId. FieldGroupName and TabName match the GroupName
        ''' and TabName that DocumentCustomFields holds once for all its fields.
        ''' </summary>
        Public Property FieldGroupID As Integer?

        Public Property FieldGroupName As String

        Public Property TabName As String

        ''' <summary>
        ''' The collections are IEnumerable here, where Document uses List, so any sequence can be
        ''' assigned while details are gathered. Moving one into Document's List needs ToList or a
        ''' new list. None has an initializer, so a Nothing value must be checked first.
        ''' </summary>
        Public Property Parties As IEnumerable(Of DocumentParty)

        Public Property Legals As IEnumerable(Of DocumentLegal)

        Public Property RelatedDocuments As IEnumerable(Of DocumentRelatedDocument)

        Public Property Assessors As IEnumerable(Of DocumentAssessor)

        Public Property Collaterals As IEnumerable(Of DocumentCollateral)

        Public Property Classes As IEnumerable(Of DocumentClass)

        Public Property CustomFields As DocumentCustomFields

        Public Property Fees As DocumentFees

        Public Property Images As IEnumerable(Of DocumentImage)

    End Class

End Namespace
