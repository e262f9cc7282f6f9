Namespace DocuProCommon.Entities.ApexProducts

    ''' <summary>
    ''' A row of CustomerProducts in the products and customers database; CustomerProductEntityMap maps it.
    ''' </summary>
    Public Class CustomerProductEntity
        Public Property Id As Integer
        Public Property CustomerId As Integer
        Public Property ProductId As Integer
        Public Property CurrentVersionId As Integer?
        Public Property UpdatedBy As String
        Public Property ActualVersionId As Integer?
    End Class

End Namespace
