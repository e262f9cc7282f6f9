Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TitleModels table.
    ''' </summary>
    Public Class TitleModelEntity

        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Active As Boolean?

    End Class

End Namespace
