Namespace DocuProCommon.POCO.DataIntegrationWizard

    ''' <summary>
    ''' A document number read from image file names, with its pages and whether it is in the database.
    ''' </summary>
    Public Class DocumentWithPagesListing

        ''' <summary>Nothing until looked up; 0 when the document is not in the database.</summary>
        Public Property DocumentId As Integer?

        Public Property DocumentNumber As String

        Public Property DateRecorded As Date

        Public Property FoundInDocumentPro As Boolean

        Public Property PagesOLD As New List(Of Integer)

        Public Property Pages As New List(Of Page)

    End Class

End Namespace
