Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ProtectedVins table.
    ''' </summary>
    Public Class ProtectedVinEntity

        Public Property ProtectedVinId As Integer
        Public Property Vin As String
        Public Property StartDate As DateTime?
        Public Property ExpirationDate As DateTime?
        Public Property Reason As String
        Public Property UserId As Integer?
        Public Property DateStamp As DateTime?

    End Class

End Namespace
