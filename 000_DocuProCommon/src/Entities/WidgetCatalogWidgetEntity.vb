Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WidgetCatalogWidgets table.
    ''' </summary>
    Public Class WidgetCatalogWidgetEntity

        Public Property CatalogID As Integer
        Public Property WidgetID As Integer

    End Class

End Namespace
