Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the FormOptions table.
    ''' </summary>
    Public Class FormOptionEntity

        Public Property FormID As Integer
        Public Property FormName As String

    End Class

End Namespace
