Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ZipCodes table.
    ''' </summary>
    Public Class ZipCodeEntity

        Public Property ZipCodeId As Integer
        Public Property Zip As String
        Public Property City As String
        Public Property State As String
        Public Property County As String
        Public Property Lat As String
        Public Property Lon As String
        Public Property Type As String

    End Class

End Namespace
