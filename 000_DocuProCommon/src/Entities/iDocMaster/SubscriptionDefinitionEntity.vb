Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of SubscriptionDefinitions in the iDoc master database; SubscriptionDefinitionEntityMap maps it.
    ''' </summary>
    Public Class SubscriptionDefinitionEntity
        Public Property Id As Integer
        Public Property CountyId As Integer?
        Public Property Name As String
        Public Property Price As Decimal?
        Public Property Duration As Integer?
        Public Property DurationCode As String
        Public Property CountySharePercent As Integer?
        Public Property IncludedViews As Integer?
        Public Property IncludedPrints As Integer?
        Public Property [Private] As Boolean?
        Public Property AllowPreview As Boolean?
        Public Property AllowAutoRenew As Boolean?
        Public Property AutoRenewByDefault As Boolean?
        Public Property SubscriptionType As Integer?
        Public Property ReportName As String
        Public Property Sort As Integer?
        Public Property AllowPrintFromPreview As Boolean?
        Public Property WatermarkImages As Boolean?
        Public Property ShowGisLink As Boolean
    End Class

End Namespace
