Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Dashboards table.
    ''' </summary>
    Public Class DashboardEntity

        Public Property Id As Long
        Public Property Name As String
        Public Property UserId As Integer?
        Public Property IsShared As Boolean
        Public Property DashboardConfig As String

    End Class

End Namespace
