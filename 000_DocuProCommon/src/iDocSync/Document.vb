Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' A document sent to the iDoc web site.
    ''' </summary>
    Public Class Document

        Public Property DocumentId As Integer

        Public Property Number As String

    End Class

End Namespace
