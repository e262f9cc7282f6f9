Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The historical-index listings sent to iDoc (the content of historic.xml).
    ''' </summary>
    Public Class HistoricalIndexListings

        <XmlElement("Listing")>
        Public Property Listings As List(Of HistoricalIndexExportListing)

        ''' <summary>
        ''' The listings as an XML document (declared UTF-8, as File.WriteAllText writes it).
        ''' </summary>
        Public Function ToXml() As String
            Using stream As New MemoryStream()
                Call New XmlSerializer(GetType(HistoricalIndexListings)).Serialize(stream, Me)
                Return New UTF8Encoding(False).GetString(stream.ToArray())
            End Using
        End Function

    End Class

End Namespace
