Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' The collateral text of one document on the index report.
    ''' </summary>
    Public Class IndexReportCollateral

        Public Property DocumentID As Integer

        Public Property Collateral As String

    End Class

End Namespace
