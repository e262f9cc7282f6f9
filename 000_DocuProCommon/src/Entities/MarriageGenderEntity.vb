Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageGenders table.
    ''' </summary>
    Public Class MarriageGenderEntity

        Public Property MarriageGenderId As Integer
        Public Property DisplayText As String
        Public Property ExportValue As String

    End Class

End Namespace
