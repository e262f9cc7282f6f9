Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TitleOdometerFlags table.
    ''' </summary>
    Public Class TitleOdometerFlagEntity

        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Active As Boolean?

    End Class

End Namespace
