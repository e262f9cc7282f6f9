Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The documents the iDoc site is to remove.
    ''' </summary>
    Public Class iDocExportRemovals

        Public Property RemovalDocuments As List(Of RemovalDocument) = New List(Of RemovalDocument)

    End Class

End Namespace
