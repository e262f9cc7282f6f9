''' <summary>
''' Holds the deed, mortgage and public trust tax amounts, each nullable so that any one can be
''' absent.
''' </summary>
Public Interface IDocumentTaxes

    Property DeedTax As Nullable(Of Decimal)

    Property MortgageTax As Nullable(Of Decimal)

    Property PublicTrustTax As Nullable(Of Decimal)
End Interface
