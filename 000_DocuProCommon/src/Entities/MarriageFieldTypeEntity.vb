Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageFieldTypes table.
    ''' </summary>
    Public Class MarriageFieldTypeEntity

        Public Property MarriageFieldTypeID As Integer
        Public Property Description As String

    End Class

End Namespace
