Namespace DocuProCommon.Reports.Criteria

    ''' <summary>
    ''' The settings of the PT55 report: the legal description template and the label of each of its tokens.
    ''' </summary>
    Public Class PT55ReportArgs

        Public Property LegalFormat As String

        Public Property LotLabel As String

        Public Property BlockLabel As String

        Public Property SubdivisionLabel As String

        Public Property CityLabel As String

        Public Property TownshipLabel As String

        Public Property SectionLabel As String

        Public Property RangeLabel As String

        Public Property LegalLabel As String

        Public Property Custom1Label As String

        Public Property Custom2Label As String

        Public Property Custom3Label As String

        Public Property NotesLabel As String

    End Class

End Namespace
