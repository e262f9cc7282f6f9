Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' A document to send to a county's iDoc web site.
    ''' </summary>
    Public Class DocumentArgs

        Public Property CountyKey As String

        Public Property Document As iDocSync.Document

    End Class

End Namespace
