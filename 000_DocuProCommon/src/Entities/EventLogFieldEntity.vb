Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the EventLogFields table.
    ''' </summary>
    Public Class EventLogFieldEntity

        Public Property FieldId As Integer
        Public Property Name As String
        Public Property Template As String

    End Class

End Namespace
