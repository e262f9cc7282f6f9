Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Classes table.
    ''' </summary>
    Public Class ClassEntity

        Public Property ClassId As Integer
        Public Property ClassName As String

    End Class

End Namespace
