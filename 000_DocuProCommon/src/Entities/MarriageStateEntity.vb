Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageStates table.
    ''' </summary>
    Public Class MarriageStateEntity

        Public Property MarriageStateID As Integer
        Public Property StateAbbreviation As String

    End Class

End Namespace
