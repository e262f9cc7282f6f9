Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the UserDashboardWidgets table.
    ''' </summary>
    Public Class UserDashboardWidgetEntity

        Public Property Id As Long
        Public Property DashboardId As Long
        Public Property UserId As Integer?
        Public Property WidgetId As Long
        Public Property DocumentName As String
        ''' <summary>
        ''' DisplayStack and DisplayIndex are non-nullable Integers, so a widget whose position is
        ''' never set sits at 0 and 0; Id, DashboardId and WidgetId are Long.
        ''' </summary>
        Public Property DisplayStack As Integer
        Public Property DisplayIndex As Integer

    End Class

End Namespace
