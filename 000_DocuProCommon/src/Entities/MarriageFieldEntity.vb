Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageFields table.
    ''' </summary>
    Public Class MarriageFieldEntity

        Public Property MarriageFieldId As Integer
        Public Property Description As String

    End Class

End Namespace
