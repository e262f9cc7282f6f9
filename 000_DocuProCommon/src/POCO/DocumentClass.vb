Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A class of a document.
    ''' </summary>
    Public Class DocumentClass

        Public Property DocumentId As Integer

        Public Property ClassID As Integer

        Public Property ClassName As String

    End Class

End Namespace
