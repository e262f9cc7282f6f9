Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' Which export profile to copy, and the name and workstation of the copy.
    ''' </summary>
    Public Class CopyExportProfileArgs

        Public Property ProfileIdToCopy As Integer

        Public Property NewProfileName As String

        Public Property WorkstationName As String

    End Class

End Namespace
