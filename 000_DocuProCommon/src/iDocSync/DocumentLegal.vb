Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' A legal description of a document in the iDoc export.
    ''' </summary>
    Public Class DocumentLegal

        ''' <summary>
        ''' Own key of the legal; DocumentID links it to its Document and is spelled with a capital
        ''' ID, as in DocumentParty, not DocumentId.
        ''' </summary>
        Public Property LegalId As Integer

        Public Property DocumentID As Integer

        Public Property Lot As String

        Public Property Block As String

        Public Property Subdivision As String

        Public Property City As String

        Public Property Township As String

        Public Property Range As String

        Public Property Section As String

        Public Property SurveyName As String

        Public Property AbstractNumber As String

        Public Property Legal As String

        Public Property LegalCompare As String

        Public Property Notes As String

        Public Property Custom1 As String

        Public Property Custom2 As String

        Public Property Custom3 As String

        ''' <summary>
        ''' Nullable, so a legal with no set order has Nothing here, and any sort on this value must
        ''' decide where such legals fall.
        ''' </summary>
        Public Property SortOrder As Integer?

    End Class

End Namespace
