Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' One historical-index listing as historic.xml holds it.
    ''' </summary>
    Public Class HistoricalIndexExportListing

        Public Property HistoricalIndexListingId As Integer

        Public Property Name As String

        Public Property IsRestricted As String

        Public Property ParentId As Integer

    End Class

End Namespace
