Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of Collateral in the iDoc county database; CollateralEntityMap maps it.
    ''' </summary>
    Public Class CollateralEntity
        Public Property CollateralId As Integer
        Public Property DocumentId As Integer?
        Public Property Year As String
        Public Property Make As String
        Public Property Vin As String
        Public Property Notes As String
    End Class

End Namespace
