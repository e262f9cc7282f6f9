Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TorrensConsiderationTypes table.
    ''' </summary>
    Public Class TorrensConsiderationTypeEntity

        Public Property ConsiderationId As Integer
        Public Property Name As String
        Public Property Active As Boolean?

    End Class

End Namespace
