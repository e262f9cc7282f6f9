Namespace DocuProCommon.Entities.ApexProducts

    ''' <summary>
    ''' A row of iDocSyncHistory in the products and customers database; IDocSyncHistoryEntityMap maps it.
    ''' </summary>
    Public Class iDocSyncHistoryEntity
        Public Property iDocSyncHistoryID As Integer
        Public Property CustomerID As Integer
        Public Property DocsAdded As Integer
        Public Property DocsUpdated As Integer
        Public Property DocsDeleted As Integer
        Public Property ImagesAdded As Integer
        Public Property ImagesUpdated As Integer
        Public Property ImagesDeleted As Integer
        Public Property Errors As Integer
        Public Property StartTime As DateTime
        Public Property EndTime As DateTime?
        Public Property Completed As Boolean
        Public Property GeneralErrorMessage As String
        Public Property Manual As Boolean
    End Class

End Namespace
