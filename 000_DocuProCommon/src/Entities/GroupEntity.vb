Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Groups table.
    ''' </summary>
    Public Class GroupEntity

        Public Property GroupID As Integer
        Public Property Name As String
        Public Property Description As String

    End Class

End Namespace
