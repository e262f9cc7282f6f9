Namespace DocuProCommon.POCO.DataIntegrationWizard

    ''' <summary>
    ''' The legal description fields of one data-integration line, before they become legal rows (one per lot).
    ''' The wizard's field maps set the fields by name.
    ''' </summary>
    Public Class Legal

        ''' <summary>
        ''' SortOrder, SubdivisionId, CityId and DocumentId are nullable, so they stay Nothing until
        ''' set, which keeps a missing value apart from 0.
        ''' </summary>
        Public Property SortOrder As Integer?

        ''' <summary>
        ''' Lot and most other fields here are Strings, so a value such as "01" keeps its leading
        ''' zero and does not equal "1".
        ''' </summary>
        Public Property Lot As String

        Public Property Block As String

        Public Property Township As String

        Public Property Section As String

        Public Property Range As String

        Public Property Notes As String

        Public Property AbstractNumber As String

        Public Property SurveyName As String

        Public Property Custom1 As String

        Public Property Custom2 As String

        Public Property Custom3 As String

        Public Property SubdivisionId As Integer?

        Public Property CityId As Integer?

        Public Property DocumentId As Integer?

        Public Property QuarterSection As String

        Public Property SixteenthSection As String

        Public Property Legal As String

        Public Property LegalCompare As String

        Public Property AlternateText As String

        ''' <summary>
        ''' DocumentNumber, ConsecutiveNumber, RecordNumber, VolumeType, VolumeNumber and PageNumber
        ''' are strings too, so their values are not limited to digits.
        ''' </summary>
        Public Property DocumentNumber As String

        Public Property ConsecutiveNumber As String

        Public Property RecordNumber As String

        Public Property VolumeType As String

        Public Property VolumeNumber As String

        Public Property PageNumber As String

    End Class

End Namespace
