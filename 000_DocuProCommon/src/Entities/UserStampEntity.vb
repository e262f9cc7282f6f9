Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the UserStamps table.
    ''' </summary>
    Public Class UserStampEntity

        Public Property Id As Integer
        Public Property UserId As Integer?
        Public Property Filename As String

    End Class

End Namespace
