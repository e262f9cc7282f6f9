Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Selects a marriage end reason by id and/or text.
    ''' </summary>
    Public Class MarriageEndReasonCriteria

        Public Property EndReasonId As Integer?

        Public Property EndReasonDescription As String

    End Class

End Namespace
