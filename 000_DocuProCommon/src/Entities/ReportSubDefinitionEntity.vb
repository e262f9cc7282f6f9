Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ReportSubDefinitions table.
    ''' </summary>
    Public Class ReportSubDefinitionEntity

        Public Property ReportSubDefinitionID As Integer
        Public Property ReportDefinitionID As Integer?
        Public Property Name As String
        Public Property LayoutData As String

    End Class

End Namespace
