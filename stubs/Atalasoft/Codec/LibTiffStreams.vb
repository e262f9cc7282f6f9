Imports System.IO
Imports BitMiracle.LibTiff.Classic

' Part of the stand-in for the imaging SDK (Atalasoft.Imaging.Codec): LibTiff.NET over a caller's stream,
' which stays open, with LibTiff's warnings (unknown private tags) kept quiet.
Namespace Atalasoft.Imaging.Codec

    ''' <summary>
    ''' Opens LibTiff.NET on a stream the caller keeps.
    ''' </summary>
    Friend Module LibTiffStreams

        Private ReadOnly _quiet As New _QuietHandler()

        Public Function Open(stream As Stream, mode As String) As BitMiracle.LibTiff.Classic.Tiff
            BitMiracle.LibTiff.Classic.Tiff.SetErrorHandler(_quiet)
            Dim tiff = BitMiracle.LibTiff.Classic.Tiff.ClientOpen("stream", mode, stream, New _KeepOpenStream())
            If tiff Is Nothing Then Throw New InvalidDataException("The data is not a TIFF file this decoder reads.")
            Return tiff
        End Function

        Private Class _KeepOpenStream
            Inherits TiffStream

            Public Overrides Sub Close(clientData As Object)
                DirectCast(clientData, Stream).Flush()
            End Sub

        End Class

        Private Class _QuietHandler
            Inherits TiffErrorHandler

            Public Overrides Sub WarningHandler(tif As BitMiracle.LibTiff.Classic.Tiff, method As String, format As String, ParamArray args As Object())
            End Sub

            Public Overrides Sub WarningHandlerExt(tif As BitMiracle.LibTiff.Classic.Tiff, clientData As Object, method As String, format As String, ParamArray args As Object())
            End Sub

        End Class

    End Module

End Namespace
