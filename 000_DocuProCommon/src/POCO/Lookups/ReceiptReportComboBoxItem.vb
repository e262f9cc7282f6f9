Imports DocuProCommon.Enums

Namespace DocuProCommon.POCO.Lookups

    ''' <summary>
    ''' A receipt layout offered for printing: its report definition and format.
    ''' </summary>
    Public Class ReceiptReportComboBoxItem

        Public Property ReportDefinitionID As Integer

        Public Property ReportName As String

        Public Property ReportPath As String

        Public Property ReportFormat As ReportFormats

    End Class

End Namespace
