Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of Documents in the iDoc county database; DocumentEntityMap maps it.
    ''' </summary>
    Public Class DocumentEntity
        Public Property DocumentId As Integer
        Public Property DocumentProDocumentId As Integer?
        Public Property DocumentNumber As String
        Public Property RecordDateTime As DateTime?
        Public Property DocumentDate As DateTime?
        Public Property Instrument As String
        Public Property Book As String
        Public Property Page As String
        Public Property Pages As Integer?
        Public Property BookType As String
        Public Property Notes As String
        Public Property ReturnName As String
        Public Property ReturnAddressLine1 As String
        Public Property ReturnAddressLine2 As String
        Public Property ReturnCity As String
        Public Property ReturnState As String
        Public Property ReturnZip As String
        Public Property ReturnDate As DateTime?
        Public Property ValidatedDate As DateTime?
        Public Property Department As String
        Public Property FileNumber As String
        Public Property Consideration As Decimal?
        Public Property Description As String
        Public Property TotalFees As Decimal?
        Public Property ReleasedBy As String
        Public Property MortgageAmount As Decimal?
        Public Property ExpirationDate As DateTime?
        Public Property VolCert As String
        Public Property DocumentClasses As ICollection(Of DocumentClassEntity) = New List(Of DocumentClassEntity)
        Public Property Collaterals As ICollection(Of CollateralEntity) = New List(Of CollateralEntity)
        Public Property AssessorNumbers As ICollection(Of AssessorNumberEntity) = New List(Of AssessorNumberEntity)
        Public Property CustomFields As ICollection(Of CustomFieldEntity) = New List(Of CustomFieldEntity)
        Public Property Legals As ICollection(Of LegalEntity) = New List(Of LegalEntity)
        Public Property Parties As ICollection(Of PartyEntity) = New List(Of PartyEntity)
        Public Property RelatedDocuments As ICollection(Of RelatedDocumentEntity) = New List(Of RelatedDocumentEntity)
        Public Property LastModifiedDate As DateTime?
    End Class

End Namespace
