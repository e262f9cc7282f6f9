Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MaritalStatus table.
    ''' </summary>
    Public Class MaritalStatusEntity

        Public Property MaritalStatusID As Integer
        Public Property Status As String

    End Class

End Namespace
