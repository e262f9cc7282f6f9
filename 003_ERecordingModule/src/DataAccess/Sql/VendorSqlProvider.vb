' Writes vendor records to eVendors: inserting a vendor, rewriting all of its columns, or changing
' only its password. The insert and the full update share one parameter builder, so both take
' every column from the IVendor object.
Imports System.Data.SqlTypes
Imports ERecordingModule.Domain
Imports Utilities.Common

Namespace DataAccess.Sql
    Friend Class VendorSqlProvider
        Inherits ADataHelper

        Friend Function AddVendor(newVendor As IVendor) As Integer
            ' Returns the identity of the inserted vendor row.
            Dim rowId As Integer = Insert(Of Integer)("INSERT INTO eVendors (VendorName, VendorCode, CustomerID, PaymentType, Password, Username) VALUES (@VendorName,@VendorCode,@CustomerID,@PaymentType,@Password,@Username) SELECT SCOPE_IDENTITY()",
                                         getVendorParameters(newVendor))

            Return rowId
        End Function

        Friend Function ChangeVendorInfo(changedVendor As IVendor) As Boolean
            ' The WHERE clause matches on the vendor's Id. Update's result is converted with
            ' CBool, so a zero result gives False.
            Return CBool(Update("UPDATE eVendors SET VendorName = @VendorName, VendorCode = @VendorCode, CustomerID = @CustomerID, PaymentType = @PaymentType, Password = @Password, Username = @Username WHERE eVendorID = @eVendorID",
                    getVendorParameters(changedVendor)))

        End Function

        ''' <summary>
        ''' The passed string is stored exactly as given; this method does no encryption.
        ''' </summary>
        Friend Function ChangeVendorPassword(encryptedPassword As String, vendorId As Integer) As Boolean
            Dim params As New List(Of IDbDataParameter)
            params.Add(New Parameter("@eVendorID", DbType.Int32, vendorId))
            params.Add(New Parameter("@Password", DbType.String, encryptedPassword))

            Return CBool(Update("UPDATE eVendors SET  Password = @Password WHERE eVendorID = @eVendorID", params))

        End Function

        Private Function getVendorParameters(vendor As IVendor) As List(Of IDbDataParameter)
            Dim params As New List(Of IDbDataParameter)
            ' @eVendorID is always included so that the update's WHERE clause can use it.
            params.Add(New Parameter("@eVendorID", DbType.Int32, vendor.Id))
            params.Add(New Parameter("@VendorName", DbType.String, vendor.Name))
            params.Add(New Parameter("@VendorCode", DbType.String, vendor.Code))
            params.Add(New Parameter("@CustomerID", DbType.Int32, vendor.CustomerId))
            params.Add(New Parameter("@PaymentType", DbType.Int32, vendor.PaymentType))
            params.Add(New Parameter("@Password", DbType.String, vendor.Password))
            params.Add(New Parameter("@Username", DbType.String, vendor.Username))
            Return params
        End Function

    End Class

End Namespace
