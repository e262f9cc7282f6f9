Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Legals table.
    ''' </summary>
    Public Class LegalEntity

        Public Property LegalId As Integer
        Public Property DocumentId As Integer?
        Public Property SortOrder As Integer?
        Public Property Lot As String
        Public Property Block As String
        Public Property SubdivisionId As Integer?
        Public Property CityId As Integer?
        Public Property Township As String
        Public Property Range As String
        Public Property Section As String
        Public Property SurveyName As String
        Public Property Custom1 As String
        Public Property Custom2 As String
        Public Property Custom3 As String
        Public Property Notes As String
        Public Property Legal As String
        Public Property AbstractNumber As String
        Public Property LegalCompare As String

        ''' <summary>
        ''' The legal's fields as one text (not a column), by which the data integration wizard tells a document's legals apart.
        ''' </summary>
        Public ReadOnly Property LegalDescription As String
            Get
                Return String.Join("|", Lot, Block, SubdivisionId, CityId, Township, Range, Section, SurveyName, AbstractNumber, Custom1, Custom2, Custom3, Legal, Notes)
            End Get
        End Property

        Public Overridable Property SubdivisionEntity As SubdivisionEntity
        Public Overridable Property CityEntity As CityEntity

    End Class

End Namespace
