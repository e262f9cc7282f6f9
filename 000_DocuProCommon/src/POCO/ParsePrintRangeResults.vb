Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The pages a print range selects and the range as it is shown.
    ''' </summary>
    Public Class ParsePrintRangeResults

        Public Property PagesToPrint As List(Of Integer)

        Public Property DisplayString As String

    End Class

End Namespace
