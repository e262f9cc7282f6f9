' Reads and writes per-document tax amounts in ePackageDocumentTaxes, where each row is identified
' by package id plus document sequence. InsertTaxes creates that row and UpdateTaxes overwrites
' it. RetrieveTaxes loads the stored tax amounts back onto a document through getTaxesFromReader.
Imports ERecordingModule.Domain

Namespace DataAccess.Sql
    Public Class TaxProviderSQL
        Inherits ADataHelper


        Friend Function InsertTaxes(document As IERecordDocument, ePackageID As Integer) As Integer
            Dim params As New List(Of IDbDataParameter)
            params.Add(New Parameter("@ePackageID", DbType.Int32, ePackageID))
            params.Add(New Parameter("@docSequence", DbType.Int32, document.Sequence))
            ' Any nullable amount without a value is sent as DBNull.Value, so its column is stored
            ' as NULL.
            params.Add(New Parameter("@consideration", If(document.Consideration.HasValue, document.Consideration.Value, DBNull.Value)))
            params.Add(New Parameter("@mortgageConsideration", If(document.MortgageConsideration.HasValue, document.MortgageConsideration.Value, DBNull.Value)))
            params.Add(New Parameter("@deedTax", If(document.Taxes.DeedTax.HasValue, document.Taxes.DeedTax.Value, DBNull.Value)))
            params.Add(New Parameter("@mortgageTax", If(document.Taxes.MortgageTax.HasValue, document.Taxes.MortgageTax.Value, DBNull.Value)))
            params.Add(New Parameter("@publicTrustTax", If(document.Taxes.PublicTrustTax.HasValue, document.Taxes.PublicTrustTax.Value, DBNull.Value)))
            Dim taxesRowId As Integer = Insert(Of Integer)("INSERT INTO ePackageDocumentTaxes (ePackageID, DocSequence, Consideration, MortgageConsideration, DeedTax, MortgageTax, PublicTrustTax) VALUES (@ePackageID, @docSequence, @consideration, @mortgageConsideration, @deedTax, @mortgageTax, @publicTrustTax) SELECT SCOPE_IDENTITY()", params)
            ' The identity of the new row, read from SCOPE_IDENTITY.
            Return taxesRowId
        End Function


        Friend Sub UpdateTaxes(document As IERecordDocument, ePackageID As Integer)
            Dim params As List(Of IDbDataParameter) = New List(Of IDbDataParameter)()
            params.Add(New Parameter("@ePackageID", DbType.Int32, ePackageID))
            params.Add(New Parameter("@docSequence", DbType.Int32, document.Sequence))
            params.Add(New Parameter("@consideration", If(document.Consideration.HasValue, document.Consideration.Value, DBNull.Value)))
            params.Add(New Parameter("@mortgageConsideration", If(document.MortgageConsideration.HasValue, document.MortgageConsideration.Value, DBNull.Value)))
            ' Deed and mortgage taxes are rounded to two places with Decimal.Round's default
            ' round-half-to-even rule, so 12.345 becomes 12.34 and 12.355 becomes 12.36. Public
            ' trust tax and the considerations are written unrounded.
            params.Add(New Parameter("@deedTax", If(document.Taxes.DeedTax.HasValue, Decimal.Round(document.Taxes.DeedTax.Value, 2), DBNull.Value)))
            params.Add(New Parameter("@mortgageTax", If(document.Taxes.MortgageTax.HasValue, Decimal.Round(document.Taxes.MortgageTax.Value, 2), DBNull.Value)))
            params.Add(New Parameter("@publicTrustTax", If(document.Taxes.PublicTrustTax.HasValue, document.Taxes.PublicTrustTax.Value, DBNull.Value)))
            ' If no row exists for this package and sequence, the update changes nothing and no
            ' row is created. SaveNewPackage inserts a tax row only when a deed or mortgage tax is
            ' present.
            Update("UPDATE ePackageDocumentTaxes SET Consideration = @consideration, MortgageConsideration = @mortgageConsideration, DeedTax = @deedTax, MortgageTax = @mortgageTax, PublicTrustTax = @publicTrustTax WHERE ePackageID = @ePackageID AND DocSequence = @docSequence", params)
        End Sub

        Friend Sub RetrieveTaxes(document As IERecordDocument, ePackageID As Integer)
            Dim params As New List(Of IDbDataParameter)
            params.Add(New Parameter("@ePackageID", DbType.Int32, ePackageID))
            params.Add(New Parameter("@docSequence", DbType.Int32, document.Sequence))

            Dim taxes As IEnumerable(Of IDocumentTaxes) = GetList(Of IDocumentTaxes)("SELECT DeedTax, MortgageTax, PublicTrustTax FROM ePackageDocumentTaxes WHERE ePackageID = @ePackageID AND DocSequence = @docSequence", AddressOf getTaxesFromReader, params)
            ' If no row matches, the document keeps the Taxes it already had. If rows match, only
            ' the first one is used.
            If taxes.Any Then
                document.Taxes = taxes.FirstOrDefault
            End If
        End Sub


        ''' <summary>
        ''' Only the three nullable tax amounts are read back; the considerations are not.
        ''' </summary>
        Private Function getTaxesFromReader(reader As IDataReader) As IDocumentTaxes
            Dim taxes As New DocumentTaxes()

            taxes.DeedTax = GetNullableDecimal(reader, reader.GetOrdinal("DeedTax"))
            taxes.MortgageTax = GetNullableDecimal(reader, reader.GetOrdinal("MortgageTax"))
            taxes.PublicTrustTax = GetNullableDecimal(reader, reader.GetOrdinal("PublicTrustTax"))

            Return taxes
        End Function

    End Class
End Namespace
