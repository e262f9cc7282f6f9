Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A document id with its number.
    ''' </summary>
    Public Class DocumentIDWithNumber

        Public Property DocumentID As Integer
        Public Property DocumentNumber As String

    End Class

End Namespace
