Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' A class of a document in the iDoc export.
    ''' </summary>
    Public Class DocumentClass

        Public Property ClassId As Integer?

        Public Property DocumentId As Integer

        Public Property Name As String

    End Class

End Namespace
