Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of Legals in the iDoc county database; LegalEntityMap maps it.
    ''' </summary>
    Public Class LegalEntity
        Public Property LegalId As Integer
        Public Property DocumentId As Integer?
        Public Property City As String
        Public Property Subdivision As String
        Public Property Block As String
        Public Property Lot As String
        Public Property Township As String
        Public Property Range As String
        Public Property Section As String
        Public Property Legal As String
        Public Property LegalCompare As Long?
        Public Property Notes As String
        Public Property Custom1 As String
        Public Property Custom2 As String
        Public Property Custom3 As String
        Public Property Sort As Integer?
        Public Property AbstractNumber As Integer?
        Public Property SurveyName As String
    End Class

End Namespace
