Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ImageTypes table.
    ''' </summary>
    Public Class ImageTypeEntity

        Public Property ImageTypeId As Integer
        Public Property Name As String
        Public Property IsPrivate As Boolean?
        Public Property ExportToiDoc As Boolean?

    End Class

End Namespace
