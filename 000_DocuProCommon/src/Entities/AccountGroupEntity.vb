Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the AccountGroups table.
    ''' </summary>
    Public Class AccountGroupEntity

        Public Property Id As Integer
        Public Property ReportName As String
        Public Property Description As String
        Public Property Sort As Integer

    End Class

End Namespace
