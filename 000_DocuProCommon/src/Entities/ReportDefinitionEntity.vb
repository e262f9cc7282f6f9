Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ReportDefinitions table.
    ''' </summary>
    Public Class ReportDefinitionEntity

        Public Property ReportDefinitionId As Integer
        Public Property Name As String
        Public Property Description As String
        Public Property LayoutData As String
        Public Property ReportType As Integer?

    End Class

End Namespace
