Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageEndReasons table.
    ''' </summary>
    Public Class MarriageEndReasonEntity

        Public Property ReasonID As Integer
        Public Property Reason As String
        Public Property Active As Boolean?
        Public Property ExportValue As Integer?

    End Class

End Namespace
