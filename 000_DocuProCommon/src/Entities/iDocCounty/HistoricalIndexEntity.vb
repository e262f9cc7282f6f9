Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of HistoricalIndex in the iDoc county database; HistoricalIndexEntityMap maps it.
    ''' </summary>
    Public Class HistoricalIndexEntity
        Public Property HistoricalIndexId As Integer
        Public Property Name As String
        Public Property ParentId As Integer?
        Public Property Restricted As Boolean?
    End Class

End Namespace
