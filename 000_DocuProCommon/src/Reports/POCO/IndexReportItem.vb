Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' A row of the grantee-grantor index report.
    ''' </summary>
    Public Class IndexReportItem

        Public Property DocumentID As Integer

        Public Property Collateral As String

    End Class

End Namespace
