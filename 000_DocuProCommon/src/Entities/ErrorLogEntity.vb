' Holds one logged exception with its user, workstation, time, type, message and stack trace.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ErrorLogs table.
    ''' </summary>
    Public Class ErrorLogEntity

        ''' <summary>
        ''' Long, so ids past Integer.MaxValue fit.
        ''' </summary>
        Public Property ErrorLogId As Long
        Public Property UserName As String
        Public Property StackTrace As String
        Public Property DateStamp As DateTime
        Public Property Workstation As String
        Public Property ExceptionType As String
        Public Property ExceptionMessage As String
        ''' <summary>
        ''' Defaults to False on a new instance.
        ''' </summary>
        Public Property EmailSent As Boolean

    End Class

End Namespace
