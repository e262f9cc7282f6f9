Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' An assessor number of a document in the iDoc export.
    ''' </summary>
    Public Class DocumentAssessor

        Public Property AssessorId As Integer

        Public Property DocumentId As Integer

        Public Property Number As String

        Public Property Sort As String

    End Class

End Namespace
