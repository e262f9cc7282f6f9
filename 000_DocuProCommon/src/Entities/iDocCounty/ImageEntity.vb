Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of Images in the iDoc county database; ImageEntityMap maps it.
    ''' </summary>
    Public Class ImageEntity
        Public Property ImageId As Integer
        Public Property DocId As Integer?
        Public Property DocumentProImageId As Integer?
        Public Property RelativePath As String
        Public Property Filename As String
        Public Property PageNumber As Integer?
    End Class

End Namespace
