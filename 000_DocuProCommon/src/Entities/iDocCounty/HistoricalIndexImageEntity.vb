Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of HistoricalIndexImages in the iDoc county database; HistoricalIndexImageEntityMap maps it.
    ''' </summary>
    Public Class HistoricalIndexImageEntity
        Public Property HistoricalIndexImageId As Integer
        Public Property HistoricalIndexId As Integer
        Public Property RelativePath As String
        Public Property Filename As String
        Public Property PageNumber As Integer
    End Class

End Namespace
