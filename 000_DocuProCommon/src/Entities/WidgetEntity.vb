Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Widgets table.
    ''' </summary>
    Public Class WidgetEntity

        Public Property Id As Long
        Public Property Name As String
        Public Property ViewSecurityKeyId As String
        Public Property InternalKey As Integer?

    End Class

End Namespace
