Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the GridViewTypes table.
    ''' </summary>
    Public Class GridViewTypeEntity

        Public Property GridViewTypeId As Integer
        Public Property Name As String

    End Class

End Namespace
