Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' One historical-index image as historic_images.xml holds it.
    ''' </summary>
    Public Class HistoricalIndexImageRecord

        Public Property HistoricalIndexListingId As String

        Public Property FileName As String

        Public Property RelativePath As String

        Public Property PageNumber As String

    End Class

End Namespace
