Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TitleBrands table.
    ''' </summary>
    Public Class TitleBrandEntity

        Public Property Id As Integer
        Public Property Alpha As String
        Public Property Code As Integer?
        Public Property Name As String
        Public Property Active As Boolean?

    End Class

End Namespace
