Namespace DocuProCommon.DocumentAPI

    ''' <summary>
    ''' The answer to a Document API search: the document set, the validated ids and the create dates.
    ''' </summary>
    Public Class DocumentAPISearchResult

        Public Property DocumentSet As New DocuProCommon.DocumentAPI.Document.documentSet
        Public Property ValidatedDocumentIds As New List(Of Integer)
        Public Property DocumentCreateDates As New List(Of Tuple(Of Integer, Date))

    End Class

End Namespace
