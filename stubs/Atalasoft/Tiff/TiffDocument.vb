Imports System.Collections.ObjectModel
Imports System.IO

' Stand-in for the imaging SDK's TiffDocument (Atalasoft.Imaging.Codec.Tiff): a TIFF file's pages.
Namespace Atalasoft.Imaging.Codec.Tiff

    ''' <summary>
    ''' A TIFF file opened for its pages.
    ''' </summary>
    Public Class TiffDocument

        Public Sub New(fileName As String)
            Dim file As New TiffFile()
            Using stream As FileStream = IO.File.OpenRead(fileName)
                file.Read(stream)
            End Using
            Pages = New ReadOnlyCollection(Of TiffDirectory)(file.Images)
        End Sub

        Public ReadOnly Property Pages As ReadOnlyCollection(Of TiffDirectory)

    End Class

End Namespace
