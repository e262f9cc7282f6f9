Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Xml.Serialization

Namespace DocuProCommon.Core.Extensions

    ''' <summary>
    ''' Serializes an object to XML text.
    ''' </summary>
    Public Module XmlExtensions

        ''' <summary>
        ''' The object as XML (XmlSerializer of its own type), declared as the UTF-8 its callers write it in.
        ''' </summary>
        <Extension()>
        Public Function ToXml(value As Object) As String
            Using stream As New MemoryStream()
                Call New XmlSerializer(value.GetType()).Serialize(stream, value)
                Return New UTF8Encoding(False).GetString(stream.ToArray())
            End Using
        End Function

    End Module

End Namespace
