Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A widget catalog category with its widgets.
    ''' </summary>
    Public Class WidgetCategory

        Public Property Id As Long

        Public Property Name As String

        Public Property Widgets As List(Of DocuProCommon.Entities.WidgetEntity)

    End Class

End Namespace
