Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Atalasoft.Imaging.Codec.Tiff
Imports Atalasoft.Imaging.Metadata
Imports LibTiff = BitMiracle.LibTiff.Classic

' Stand-in for the imaging SDK's TiffDecoder (Atalasoft.Imaging.Codec): the pages of a TIFF file, decoded by
' LibTiff.NET (any compression libtiff reads), and single tags read from a page.
Namespace Atalasoft.Imaging.Codec

    ''' <summary>
    ''' Reads TIFF pages and tags.
    ''' </summary>
    Public Class TiffDecoder

        ''' <summary>
        ''' The tag of that number on that page (0 the first) of the file, or Nothing.
        ''' </summary>
        Public Shared Function GetTiffTag(tagId As TiffTagID, fileName As String, frameIndex As Integer) As TiffTag
            Dim file As New TiffFile()
            Using stream As FileStream = IO.File.OpenRead(fileName)
                file.Read(stream)
            End Using
            If frameIndex < 0 OrElse frameIndex >= file.Images.Count Then Throw New ArgumentOutOfRangeException(NameOf(frameIndex))
            Return file.Images(frameIndex).Tags.LookupTag(tagId)
        End Function

        Friend Function IsValidFormat(stream As Stream) As Boolean
            Dim header(7) As Byte
            Dim start As Long = stream.Position
            Dim read As Integer = stream.Read(header, 0, header.Length)
            stream.Seek(start, SeekOrigin.Begin)
            Return read = header.Length AndAlso TiffFile.IsTiff(header)
        End Function

        ''' <summary>
        ''' The number of pages in the TIFF stream.
        ''' </summary>
        Public Function GetFrameCount(stream As Stream) As Integer
            Using tiff = LibTiffStreams.Open(stream, "r")
                Return tiff.NumberOfDirectories()
            End Using
        End Function

        ''' <summary>
        ''' Decodes that page (0 the first) of the TIFF stream.
        ''' </summary>
        Public Function Read(stream As Stream, frameIndex As Integer, progress As Object) As AtalaImage
            Using tiff = LibTiffStreams.Open(stream, "r")
                If frameIndex < 0 OrElse frameIndex >= tiff.NumberOfDirectories() OrElse Not tiff.SetDirectory(CShort(frameIndex)) Then
                    Throw New ArgumentOutOfRangeException(NameOf(frameIndex))
                End If
                Dim width As Integer = tiff.GetField(LibTiff.TiffTag.IMAGEWIDTH)(0).ToInt()
                Dim height As Integer = tiff.GetField(LibTiff.TiffTag.IMAGELENGTH)(0).ToInt()
                Dim raster(width * height - 1) As Integer
                If Not tiff.ReadRGBAImageOriented(width, height, raster, LibTiff.Orientation.TOPLEFT) Then
                    Throw New InvalidDataException("The TIFF page could not be decoded.")
                End If
                For i As Integer = 0 To raster.Length - 1
                    Dim abgr As Integer = raster(i)
                    ' LibTiff gives A B G R from the high byte down; the bitmap wants A R G B.
                    raster(i) = (abgr And &HFF00FF00) Or ((abgr And &HFF) << 16) Or ((abgr >> 16) And &HFF)
                Next
                Using bitmap As New Bitmap(width, height, PixelFormat.Format32bppArgb)
                    Pixels.WriteArgb(bitmap, raster)
                    Dim image As New AtalaImage(bitmap)
                    image.Resolution = _ReadResolution(tiff)
                    Return image
                End Using
            End Using
        End Function

        Private Shared Function _ReadResolution(tiff As LibTiff.Tiff) As Dpi
            Dim x = tiff.GetField(LibTiff.TiffTag.XRESOLUTION)
            Dim y = tiff.GetField(LibTiff.TiffTag.YRESOLUTION)
            Dim unit = tiff.GetField(LibTiff.TiffTag.RESOLUTIONUNIT)
            Dim xValue As Double = If(x Is Nothing, 96.0, x(0).ToDouble())
            Dim yValue As Double = If(y Is Nothing, xValue, y(0).ToDouble())
            Dim units As ResolutionUnit = If(unit IsNot Nothing AndAlso unit(0).ToInt() = LibTiff.ResUnit.CENTIMETER, ResolutionUnit.DotsPerCentimeter, ResolutionUnit.DotsPerInch)
            Return New Dpi(xValue, yValue, units)
        End Function

    End Class

End Namespace
