Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Keys table.
    ''' </summary>
    Public Class KeyEntity

        Public Property KeyId As String
        Public Property KeyGroupId As Integer?
        Public Property KeyName As String
        Public Property Description As String
        Public Property Warning As Boolean?

    End Class

End Namespace
