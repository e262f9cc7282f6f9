Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The outcome of a book/page auto-roll check: where the document lands and the book type's next book and page.
    ''' </summary>
    Public Class AutoRollInfo

        Public Property BookTypeNextAvailablePage As Integer
        Public Property BookTypeNextBookNumber As Integer
        Public Property DocumentBookNumber As String
        Public Property DocumentPageNumber As String
        Public Property BookNumberRolled As Boolean

    End Class

End Namespace
