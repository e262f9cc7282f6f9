Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The historical-index images sent to iDoc (the content of historic_images.xml).
    ''' </summary>
    Public Class HistoricalIndexImages

        <XmlElement("Image")>
        Public Property Images As List(Of HistoricalIndexImageRecord)

        ''' <summary>
        ''' The images as an XML document (declared UTF-8, as File.WriteAllText writes it).
        ''' </summary>
        Public Function ToXml() As String
            Using stream As New MemoryStream()
                Call New XmlSerializer(GetType(HistoricalIndexImages)).Serialize(stream, Me)
                Return New UTF8Encoding(False).GetString(stream.ToArray())
            End Using
        End Function

    End Class

End Namespace
