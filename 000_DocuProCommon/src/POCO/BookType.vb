Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A book type (book/page numbering scheme) as the screens edit it.
    ''' </summary>
    Public Class BookType

        Public Property BookTypeID As Integer
        Public Property TypeName As String
        Public Property CurrentBookName As String
        Public Property MaxAvailablePages As Integer?
        Public Property NextAvailablePage As Integer?
        Public Property IncrementType As Integer?
        Public Property AutoBook As Boolean
        Public Property CurrentVolCertName As String
        Public Property AllowOverage As Boolean
        Public Property AllowSpanMultipleBooks As Boolean
        Public Property AutoRoll As Boolean

    End Class

End Namespace
