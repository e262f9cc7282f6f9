Namespace DocuProCommon.DocumentAPI.Document

    ''' <summary>
    ''' One named field of a Document API document.
    ''' </summary>
    Public Class documentSetDocumentField

        Public Property name As String
        Public Property instance As String
        Public Property fieldType As String
        Public Property Value As String

    End Class

End Namespace
