Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkstationDetails table.
    ''' </summary>
    Public Class WorkstationDetailEntity

        Public Property ID As Integer
        Public Property WorkstationName As String
        Public Property WindowsUser As String
        Public Property OperatingSystem As String
        Public Property Memory As String
        Public Property CPU As String
        Public Property DocuProVersion As String
        Public Property ScreenResolution As String
        Public Property CPUArchitechture As String
        Public Property ComputerDescription As String
        Public Property Domain As String
        Public Property MaxDotNet As String
        Public Property ShellVersion As String
        Public Property FirstRunDateTime As DateTime?
        Public Property IsInternetConnected As Boolean?
        Public Property DateStamp As DateTime?

    End Class

End Namespace
