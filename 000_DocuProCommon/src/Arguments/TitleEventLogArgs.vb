Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' An entry to write to the titles event log.
    ''' </summary>
    Public Class TitleEventLogArgs

        Public Property UserName As String

        Public Property UserId As Integer?

        Public Property ActionType As String

        Public Property Details As String

        Public Property EventDateTime As DateTime?

        Public Property Title As String

        Public Property TitleId As Integer?

        Public Property Workstation As String

    End Class

End Namespace
