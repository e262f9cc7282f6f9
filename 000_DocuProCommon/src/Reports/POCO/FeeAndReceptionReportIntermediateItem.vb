Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' A row of the fee and reception report query, before it is sorted and reduced to one row per document.
    ''' </summary>
    Public Class FeeAndReceptionReportIntermediateItem

        Public Property DocumentId As Integer

        Public Property DocumentNumber As String

        Public Property BookOrder As String

        Public Property PageOrder As String

        Public Property RecordDateTime As DateTime?

        Public Property ClassId As Integer?

        Public Property InstrumentGroupId As Integer?

    End Class

End Namespace
