Namespace DocuProCommon.Entities.ApexProducts

    ''' <summary>
    ''' A row of CustomerTypes in the products and customers database; ApexCustomerTypeEntityMap maps it.
    ''' </summary>
    Public Class ApexCustomerTypeEntity
        Public Property CustomerTypeID As Integer
        Public Property Description As String
    End Class

End Namespace
