Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the InstrumentForms table.
    ''' </summary>
    Public Class InstrumentFormEntity

        Public Property InstrumentId As Integer
        Public Property ReportDefinitionId As Integer

    End Class

End Namespace
