Namespace DocuProCommon.POCO.Results

    ''' <summary>
    ''' The documents and images a resync matched.
    ''' </summary>
    Public Class DocumentResyncResult

        Public Property Documents As New List(Of DocuProCommon.Entities.DocumentEntity)
        Public Property Images As New List(Of DocuProCommon.Entities.ImageEntity)

    End Class

End Namespace
