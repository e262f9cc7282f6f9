Namespace DocuProCommon.Entities.ApexProducts

    ''' <summary>
    ''' A row of Customers in the products and customers database; ApexCustomerEntityMap maps it.
    ''' </summary>
    Public Class ApexCustomerEntity
        Public Property CustomerId As Integer
        Public Property CustomerName As String
        Public Property CustomerState As String
        Public Property CustomerKey As String
        Public Property HardwareKey As String
        Public Property UpdatePath As String
        Public Property FtpInstallFolder As String
        Public Property LastKeyRequest As DateTime?
        Public Property LastNewsRequest As DateTime?
        Public Property IDocUrl As String
        Public Property CustomerTypeId As Integer
        Public Property LastGetStatsQueriesRequest As DateTime?
        Public Property LastSetStatsRequest As DateTime?
        Public Property InstallDate As DateTime?
        Public Property Population As Long?
        Public Property DocuproVersion As String
        Public Property UpdateDate As DateTime?
        Public Property CustomerType As ApexCustomerTypeEntity
    End Class

End Namespace
