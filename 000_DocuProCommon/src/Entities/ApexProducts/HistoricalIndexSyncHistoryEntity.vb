Namespace DocuProCommon.Entities.ApexProducts

    ''' <summary>
    ''' A row of HistoricalIndexSyncHistory in the products and customers database; HistoricalIndexSyncHistoryEntityMap maps it.
    ''' </summary>
    Public Class HistoricalIndexSyncHistoryEntity
        Public Property HistoricalIndexSyncHistoryID As Integer
        Public Property CustomerID As Integer
        Public Property RecordsAdded As Integer
        Public Property RecordsUpdated As Integer
        Public Property RecordsDeleted As Integer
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
