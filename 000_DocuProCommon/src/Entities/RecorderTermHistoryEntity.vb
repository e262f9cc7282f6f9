Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the RecorderTermHistory table.
    ''' </summary>
    Public Class RecorderTermHistoryEntity

        Public Property RecorderTermHistoryId As Integer
        Public Property Name As String
        Public Property TermStart As DateTime?
        Public Property TermEnd As DateTime?

    End Class

End Namespace
