Namespace DocuProCommon.Entities.ApexProducts

    ''' <summary>
    ''' A row of Products in the products and customers database; ApexProductEntityMap maps it.
    ''' </summary>
    Public Class ApexProductEntity
        Public Property ProductID As Integer
        Public Property Name As String
        Public Property Description As String
        Public Property Key As String
    End Class

End Namespace
