Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' One legal description on the PT55 attachment.
    ''' </summary>
    Public Class PT55Legal

        Public Property LegalDescription As String

    End Class

End Namespace
