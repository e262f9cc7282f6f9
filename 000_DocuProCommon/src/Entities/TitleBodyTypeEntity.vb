Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TitleBodyTypes table.
    ''' </summary>
    Public Class TitleBodyTypeEntity

        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Active As Boolean?
        Public Property UseVinCheck As Boolean?

    End Class

End Namespace
