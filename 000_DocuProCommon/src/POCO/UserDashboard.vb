Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A dashboard in a user's dashboard list.
    ''' </summary>
    Public Class UserDashboard

        Public Property Id As Long

        Public Property Name As String

        Public Property UserId As Integer?

    End Class

End Namespace
