Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A township, range and section found on legals, to be turned into a TRS row.
    ''' </summary>
    Public Class LegalToTRSConversion

        Public Property LegalTownship As String

        Public Property LegalRange As String

        Public Property LegalSection As String

    End Class

End Namespace
