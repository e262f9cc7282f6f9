' Holds the consideration amounts and the deed, mortgage and public trust taxes for one document
' of an e-package, keyed by package, sequence and document id.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ePackageDocumentTaxes table.
    ''' </summary>
    Public Class EPackageDocumentTaxEntity

        Public Property Id As Integer
        Public Property EPackageId As Integer?
        Public Property DocSequence As Integer?
        Public Property DocumentID As Integer?
        ''' <summary>
        ''' Decimal? keeps exact base-10 amounts; Nothing stands for a NULL column and is not the
        ''' same as 0.
        ''' </summary>
        Public Property Consideration As Decimal?
        Public Property MortgageConsideration As Decimal?
        Public Property DeedTax As Decimal?
        Public Property MortgageTax As Decimal?
        Public Property PublicTrustTax As Decimal?

    End Class

End Namespace
