Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of CountyGISAPIIntegration in the iDoc master database; CountyGISAPIIntegrationEntityMap maps it.
    ''' </summary>
    Public Class CountyGISAPIIntegrationEntity
        Public Property IntegrationApiid As Decimal
        Public Property CountyId As Integer
        Public Property IpAddress As String
        Public Property KeyName As String
    End Class

End Namespace
