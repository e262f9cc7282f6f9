Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' The workstation details a county's workstation reports.
    ''' </summary>
    Public Class UpdateWorkstationDetailsArgs

        Public Property CustomerId As Integer

        Public Property WorkstationName As String

        Public Property WindowsUser As String

        Public Property OperatingSystem As String

        Public Property Memory As String

        Public Property CPU As String

        Public Property IsInternetConnected As String

        Public Property DocuProVersion As String

        Public Property ScreenResolution As String

        Public Property CPUArchitechture As String

        Public Property ComputerDescription As String

        Public Property Domain As String

        Public Property MaxDotNetVersion As String

        Public Property ShellVersion As String

    End Class

End Namespace
