Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A widget row of a dashboard layout with its widget key.
    ''' </summary>
    Public Class UserDashboardLoader

        Public Property Id As Long

        Public Property DashboardId As Long

        Public Property UserId As Integer?

        Public Property WidgetId As Long

        Public Property DocumentName As String

        Public Property DisplayStack As Integer

        Public Property DisplayIndex As Integer

        Public Property InternalKey As Integer?

    End Class

End Namespace
