' Holds one page image of a historical index listing, located by relative path and file name.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the HistoricalIndexImages table.
    ''' </summary>
    Public Class HistoricalIndexImageEntity

        Public Property HistoricalIndexImageId As Integer
        Public Property HistoricalIndexListingId As Integer
        ''' <summary>
        ''' A plain Integer, so an unset instance reads page 0.
        ''' </summary>
        Public Property PageNumber As Integer
        Public Property RelativePath As String
        Public Property FileName As String
        Public Property LastModifiedDateTime As DateTime?

    End Class

End Namespace
