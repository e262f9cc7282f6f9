Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the CustomerUpdateLog table of the products database.
    ''' </summary>
    Public Class CustomerUpdateLogEntity

        Public Property RecordId As Integer
        Public Property CustomerId As Integer
        Public Property FromVersion As String
        Public Property ToVersion As String
        Public Property UpdateResult As Boolean
        Public Property Details As String
        Public Property Timestamp As DateTime
        Public Property ErrorMessage As String
        Public Property UpdatedBy As String

    End Class

End Namespace
