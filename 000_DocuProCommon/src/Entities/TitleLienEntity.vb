Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TitleLiens table.
    ''' </summary>
    Public Class TitleLienEntity

        Public Property LienId As Integer
        Public Property Number As String
        Public Property Line1 As String
        Public Property Line2 As String
        Public Property Line3 As String
        Public Property Line4 As String
        Public Property Notes As String
        Public Property LienHolder As String
        ''' <summary>
        ''' TitleId is nullable, so a lien can exist without a title; DocumentId and
        ''' TerminationDocumentId are likewise separate nullable Integer references.
        ''' </summary>
        Public Property TitleId As Integer?
        Public Property Released As Boolean?
        Public Property ReleaseDateTime As DateTime?
        Public Property DocumentId As Integer?
        ''' <summary>
        ''' Amount is Decimal?, and Pages and NumberOfTitles are Integer?, so Nothing, not 0, marks
        ''' a value that was never given.
        ''' </summary>
        Public Property Amount As Decimal?
        Public Property Pages As Integer?
        Public Property NumberOfTitles As Integer?
        Public Property TerminationDocumentId As Integer?

    End Class

End Namespace
