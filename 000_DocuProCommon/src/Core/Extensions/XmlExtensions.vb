Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization

Namespace DocuProCommon.Core.Extensions

    ''' <summary>
    ''' Serializes an object to XML text.
    ''' </summary>
    Public Module XmlExtensions

        ''' <summary>
        ''' The object as XML (XmlSerializer of its own type).
        ''' </summary>
        <Extension()>
        Public Function ToXml(value As Object) As String
            Dim serializer As New XmlSerializer(value.GetType())

            Using writer As New StringWriter()
                serializer.Serialize(writer, value)
                Return writer.ToString()
            End Using
        End Function

    End Module

End Namespace
