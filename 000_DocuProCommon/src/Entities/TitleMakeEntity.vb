Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TitleMakes table.
    ''' </summary>
    Public Class TitleMakeEntity

        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Active As Boolean?

    End Class

End Namespace
