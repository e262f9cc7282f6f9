Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TitleColors table.
    ''' </summary>
    Public Class TitleColorEntity

        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Active As Boolean?

    End Class

End Namespace
