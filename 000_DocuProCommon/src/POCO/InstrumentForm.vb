Imports DocuProCommon.Enums

Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The report layout an instrument (document type) uses for one report type.
    ''' </summary>
    Public Class InstrumentForm

        Public Property InstrumentId As Integer

        Public Property ReportDefinitionId As Integer

        Public Property ReportyType As ReportTypes

    End Class

End Namespace
