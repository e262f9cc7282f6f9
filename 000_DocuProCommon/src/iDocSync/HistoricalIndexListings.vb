Imports System.Xml.Serialization

Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The historical-index listings sent to iDoc (the content of historic.xml).
    ''' </summary>
    Public Class HistoricalIndexListings

        <XmlElement("Listing")>
        Public Property Listings As List(Of HistoricalIndexExportListing)

    End Class

End Namespace
