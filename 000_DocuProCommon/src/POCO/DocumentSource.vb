Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A source a document comes in by (paper, e-recording, ...), with its return methods.
    ''' </summary>
    Public Class DocumentSource

        Public Property SourceID As Integer
        Public Property SourceName As String
        Public Property DefaultReturnMethodID As Integer?
        Public Property AllowedReturnTypes As New List(Of Integer)

    End Class

End Namespace
