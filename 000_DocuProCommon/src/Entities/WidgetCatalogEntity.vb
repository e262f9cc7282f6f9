Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WidgetCatalog table.
    ''' </summary>
    Public Class WidgetCatalogEntity

        Public Property Id As Long
        Public Property Name As String

    End Class

End Namespace
