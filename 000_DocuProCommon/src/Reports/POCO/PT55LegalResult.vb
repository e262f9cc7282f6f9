Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' The legal descriptions of a PT55 form: the text that fits the field and the legals left for the attachment.
    ''' </summary>
    Public Class PT55LegalResult

        Public Property MainLegalDescription As String

        Public Property AdditionalLegalDescriptions As New List(Of PT55Legal)

    End Class

End Namespace
