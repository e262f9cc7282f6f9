Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of RelatedDocs in the iDoc county database; RelatedDocEntityMap maps it.
    ''' </summary>
    Public Class RelatedDocumentEntity
        Public Property RelatedId As Integer
        Public Property DocumentId As Integer?
        Public Property DocumentNumber As String
        Public Property Book As String
        Public Property Page As String
        Public Property PartialRelease As Boolean?
        Public Property FullRelease As Boolean?
        Public Property VolCert As String
    End Class

End Namespace
