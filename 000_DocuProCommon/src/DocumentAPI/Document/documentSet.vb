Namespace DocuProCommon.DocumentAPI.Document

    ''' <summary>
    ''' The documents a Document API search returns.
    ''' </summary>
    Public Class documentSet

        Public Property Document As New List(Of documentSetDocument)

    End Class

End Namespace
