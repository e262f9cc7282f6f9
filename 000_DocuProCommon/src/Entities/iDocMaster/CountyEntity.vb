Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of Counties in the iDoc master database; CountyEntityMap maps it.
    ''' </summary>
    Public Class CountyEntity
        Public Property Id As Integer
        Public Property Name As String
        Public Property State As String
        Public Property Key As String
        Public Property DatabaseServer As String
        Public Property DatabaseName As String
        Public Property ImagePath As String
        Public Property AllowBasicSearch As Boolean
        Public Property SearchNotice As String
        Public Property Terms As String
        Public Property DataAvailability As String
        Public Property LastUpdated As DateTime?
        Public Property ValidatedThrough As DateTime?
        Public Property IndexedThrough As DateTime?
        Public Property Active As Boolean?
        Public Property DisplayDates As String
        Public Property MoreInfoUrl As String
        Public Property PaymentReportedThrough As DateTime?
        Public Property WatermarkText As String
        Public Property ExactLegalSearch As Boolean
        Public Property MonthlyHostingFee As Decimal
        Public Property AchTotalFees As Boolean
        Public Property GisUrl As String
        Public Property RestrictPrintResults As Boolean
        Public Property LicensedForDocumentAlerts As Boolean
        Public Property LastDocAlert As DateTime?
    End Class

End Namespace
