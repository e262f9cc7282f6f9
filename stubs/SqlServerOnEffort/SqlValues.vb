' Stand-in for SQL Server's comparison and conversion of values (NULL, numbers, bit, case-insensitive text).
Imports System.Globalization

''' <summary>Compares and converts values as SQL Server does under its default collation.</summary>
Friend Module SqlValues

    ''' <summary>Whether the value is SQL NULL.</summary>
    Public Function IsNull(value As Object) As Boolean
        Return value Is Nothing OrElse TypeOf value Is DBNull
    End Function

    ''' <summary>
    ''' The order of two values: Nothing when either is NULL; numbers and bits as numbers, dates as dates
    ''' (text converted to the other's type), text without case and trailing spaces.
    ''' </summary>
    Public Function Compare(left As Object, right As Object) As Integer?
        If IsNull(left) OrElse IsNull(right) Then Return Nothing
        If _IsNumber(left) OrElse _IsNumber(right) Then
            Return Decimal.Compare(_ToDecimal(left), _ToDecimal(right))
        End If
        If TypeOf left Is DateTime OrElse TypeOf right Is DateTime Then
            Return DateTime.Compare(Convert.ToDateTime(left, CultureInfo.InvariantCulture), Convert.ToDateTime(right, CultureInfo.InvariantCulture))
        End If
        Return String.Compare(Convert.ToString(left, CultureInfo.InvariantCulture).TrimEnd(" "c), Convert.ToString(right, CultureInfo.InvariantCulture).TrimEnd(" "c), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The value converted to a column's type (Nothing for NULL).</summary>
    Public Function ConvertTo(value As Object, type As Type) As Object
        If IsNull(value) Then Return Nothing
        type = If(Nullable.GetUnderlyingType(type), type)
        If type.IsInstanceOfType(value) Then Return value
        If type Is GetType(Boolean) Then Return _ToDecimal(value) <> 0
        If TypeOf value Is Boolean Then value = If(CBool(value), 1, 0)
        Return Convert.ChangeType(value, type, CultureInfo.InvariantCulture)
    End Function

    Private Function _IsNumber(value As Object) As Boolean
        Select Case Type.GetTypeCode(value.GetType())
            Case TypeCode.Boolean, TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                 TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return True
        End Select
        Return False
    End Function

    Private Function _ToDecimal(value As Object) As Decimal
        If TypeOf value Is Boolean Then Return If(CBool(value), 1D, 0D)
        Return Convert.ToDecimal(value, CultureInfo.InvariantCulture)
    End Function

End Module
