Imports System.Drawing
Imports System.IO
Imports Atalasoft.Imaging.Codec

' Stand-in for the imaging SDK's BitonalFileSystemImageSource (Atalasoft.Imaging): the pages of an image file,
' each reduced to black and white (luminance below one half is black).
Namespace Atalasoft.Imaging

    ''' <summary>
    ''' The pages of an image file on disk, each made bitonal.
    ''' </summary>
    Public Class BitonalFileSystemImageSource
        Inherits ImageSource

        Private ReadOnly _path As String
        Private ReadOnly _loadAllFrames As Boolean
        Private ReadOnly _images As New List(Of AtalaImage)

        ''' <summary>
        ''' The file's pages: all of them with loadAllFrames True, else the first.
        ''' </summary>
        Public Sub New(path As String, loadAllFrames As Boolean)
            If Not File.Exists(path) Then Throw New FileNotFoundException("The image file was not found.", path)
            _path = path
            _loadAllFrames = loadAllFrames
        End Sub

        Friend Overrides Function GetImages() As IEnumerable(Of AtalaImage)
            If _images.Count = 0 Then
                Using stream As FileStream = File.OpenRead(_path)
                    Dim decoder As New TiffDecoder()
                    If decoder.IsValidFormat(stream) Then
                        Dim count As Integer = If(_loadAllFrames, decoder.GetFrameCount(stream), 1)
                        For frame As Integer = 0 To count - 1
                            stream.Seek(0, SeekOrigin.Begin)
                            _images.Add(_MakeBitonal(decoder.Read(stream, frame, Nothing)))
                        Next
                    Else
                        Using bitmap As New Bitmap(stream)
                            _images.Add(_MakeBitonal(New AtalaImage(bitmap)))
                        End Using
                    End If
                End Using
            End If
            Return _images
        End Function

        Private Shared Function _MakeBitonal(image As AtalaImage) As AtalaImage
            Pixels.MakeBitonal(image.Bitmap)
            Return image
        End Function

        Public Overrides Sub Dispose()
            For Each image In _images
                image.Dispose()
            Next
            _images.Clear()
        End Sub

    End Class

End Namespace
