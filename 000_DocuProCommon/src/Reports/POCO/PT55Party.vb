Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' A party of a PT55 document.
    ''' </summary>
    Public Class PT55Party

        Public Property DocumentID As Integer

        Public Property PartyName As String

        Public Property Type As Integer?

        Public Property Sort As Integer?

    End Class

End Namespace
