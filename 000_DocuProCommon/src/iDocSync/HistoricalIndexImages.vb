Imports System.Xml.Serialization

Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The historical-index images sent to iDoc (the content of historic_images.xml).
    ''' </summary>
    Public Class HistoricalIndexImages

        <XmlElement("Image")>
        Public Property Images As List(Of HistoricalIndexImageRecord)

    End Class

End Namespace
