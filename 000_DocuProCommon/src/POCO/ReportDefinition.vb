Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A report layout by its id and name.
    ''' </summary>
    Public Class ReportDefinition

        Public Property ReportDefinitionID As Integer

        Public Property ReportName As String

    End Class

End Namespace
