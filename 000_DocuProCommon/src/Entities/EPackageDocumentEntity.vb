Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ePackageDocuments table.
    ''' </summary>
    Public Class EPackageDocumentEntity

        Public Property EPackageDocumentID As Integer
        Public Property EPackageID As Integer?
        Public Property DocumentID As Integer?
        Public Property DocumentSequence As Integer?

    End Class

End Namespace
