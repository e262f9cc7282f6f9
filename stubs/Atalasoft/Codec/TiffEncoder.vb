Imports System.IO
Imports Atalasoft.Imaging.Metadata
Imports LibTiff = BitMiracle.LibTiff.Classic

' Stand-in for the imaging SDK's TiffEncoder (Atalasoft.Imaging.Codec): writes pages as one TIFF by
' LibTiff.NET, each a page of its own. CCITT group 4 and group 3 write black and white (luminance below one half
' is black); the other compressions write 8-bit RGB. Of TiffTags only PhotometricInterpretation is written,
' and only for black and white (0 white is zero, 1 black is zero; without it 0).
Namespace Atalasoft.Imaging.Codec

    ''' <summary>
    ''' Writes pages to a TIFF stream.
    ''' </summary>
    Public Class TiffEncoder

        Public Sub New()
            Me.New(TiffCompression.Default)
        End Sub

        Public Sub New(compression As TiffCompression)
            Me.Compression = compression
        End Sub

        Public Property Compression As TiffCompression

        Public Property TiffTags As TiffTagCollection

        ''' <summary>
        ''' Writes every page of the source to the stream, which stays open.
        ''' </summary>
        Public Sub Save(stream As Stream, images As ImageSource, progress As Object)
            ' The progress argument is ignored in this stub, in both Save overloads; the SDK's
            ' Save takes a progress event handler there and reports the save's progress through it
            ' when one is given.
            _Write(stream, images.GetImages().ToList())
        End Sub

        ''' <summary>
        ''' Writes one page to the stream, which stays open.
        ''' </summary>
        Public Sub Save(stream As Stream, image As AtalaImage, progress As Object)
            _Write(stream, New List(Of AtalaImage) From {image})
        End Sub

        Friend Sub _Write(stream As Stream, images As IList(Of AtalaImage))
            If images.Count = 0 Then Throw New ArgumentException("There is no page to write.", NameOf(images))
            Using tiff = LibTiffStreams.Open(stream, "w")
                For page As Integer = 0 To images.Count - 1
                    Dim image As AtalaImage = images(page)
                    tiff.SetField(LibTiff.TiffTag.IMAGEWIDTH, image.Width)
                    tiff.SetField(LibTiff.TiffTag.IMAGELENGTH, image.Height)
                    tiff.SetField(LibTiff.TiffTag.PLANARCONFIG, LibTiff.PlanarConfig.CONTIG)
                    tiff.SetField(LibTiff.TiffTag.ROWSPERSTRIP, image.Height)
                    tiff.SetField(LibTiff.TiffTag.XRESOLUTION, image.Resolution.X)
                    tiff.SetField(LibTiff.TiffTag.YRESOLUTION, image.Resolution.Y)
                    tiff.SetField(LibTiff.TiffTag.RESOLUTIONUNIT, If(image.Resolution.Units = ResolutionUnit.DotsPerCentimeter, LibTiff.ResUnit.CENTIMETER, LibTiff.ResUnit.INCH))
                    If images.Count > 1 Then
                        tiff.SetField(LibTiff.TiffTag.SUBFILETYPE, LibTiff.FileType.PAGE)
                        tiff.SetField(LibTiff.TiffTag.PAGENUMBER, page, images.Count)
                    End If
                    Dim argb As Integer() = Pixels.ReadArgb(image.Bitmap)
                    If Compression = TiffCompression.Group4FaxEncoding OrElse Compression = TiffCompression.Group3FaxEncoding Then
                        _WriteBitonal(tiff, image, argb)
                    Else
                        _WriteRgb(tiff, image, argb)
                    End If
                    tiff.WriteDirectory()
                Next
            End Using
        End Sub

        Private Sub _WriteBitonal(tiff As LibTiff.Tiff, image As AtalaImage, argb As Integer())
            Dim photometric As Integer = 0
            Dim photometricTag As TiffTag = If(TiffTags Is Nothing, Nothing, TiffTags.LookupTag(TiffTagID.PhotometricInterpretation))
            If photometricTag IsNot Nothing Then photometric = Convert.ToInt32(photometricTag.Data)
            tiff.SetField(LibTiff.TiffTag.COMPRESSION, If(Compression = TiffCompression.Group4FaxEncoding, LibTiff.Compression.CCITTFAX4, LibTiff.Compression.CCITTFAX3))
            tiff.SetField(LibTiff.TiffTag.PHOTOMETRIC, If(photometric = 1, LibTiff.Photometric.MINISBLACK, LibTiff.Photometric.MINISWHITE))
            tiff.SetField(LibTiff.TiffTag.BITSPERSAMPLE, 1)
            tiff.SetField(LibTiff.TiffTag.SAMPLESPERPIXEL, 1)
            tiff.SetField(LibTiff.TiffTag.FILLORDER, LibTiff.FillOrder.MSB2LSB)
            Dim blackBit As Boolean = photometric <> 1
            Dim row((image.Width + 7) \ 8 - 1) As Byte
            For y As Integer = 0 To image.Height - 1
                Array.Clear(row, 0, row.Length)
                For x As Integer = 0 To image.Width - 1
                    If Pixels.IsBlack(argb(y * image.Width + x)) = blackBit Then row(x >> 3) = row(x >> 3) Or CByte(&H80 >> (x And 7))
                Next
                tiff.WriteScanline(row, y)
            Next
        End Sub

        Private Sub _WriteRgb(tiff As LibTiff.Tiff, image As AtalaImage, argb As Integer())
            Dim scheme As LibTiff.Compression
            Select Case Compression
                Case TiffCompression.NoCompression : scheme = LibTiff.Compression.NONE
                Case TiffCompression.PackBits : scheme = LibTiff.Compression.PACKBITS
                ' Default, like any compression not named above, gives LZW and 8-bit RGB in this
                ' stub whatever the page holds; in the SDK, Default lets the encoder choose a
                ' compression that suits the image's pixel format.
                Case Else : scheme = LibTiff.Compression.LZW
            End Select
            tiff.SetField(LibTiff.TiffTag.COMPRESSION, scheme)
            tiff.SetField(LibTiff.TiffTag.PHOTOMETRIC, LibTiff.Photometric.RGB)
            tiff.SetField(LibTiff.TiffTag.BITSPERSAMPLE, 8)
            tiff.SetField(LibTiff.TiffTag.SAMPLESPERPIXEL, 3)
            Dim row(image.Width * 3 - 1) As Byte
            For y As Integer = 0 To image.Height - 1
                For x As Integer = 0 To image.Width - 1
                    Dim value As Integer = argb(y * image.Width + x)
                    Dim alpha As Integer = (value >> 24) And &HFF
                    ' Over white, by alpha.
                    row(3 * x) = CByte((((value >> 16) And &HFF) * alpha + 255 * (255 - alpha)) \ 255)
                    row(3 * x + 1) = CByte((((value >> 8) And &HFF) * alpha + 255 * (255 - alpha)) \ 255)
                    row(3 * x + 2) = CByte(((value And &HFF) * alpha + 255 * (255 - alpha)) \ 255)
                Next
                tiff.WriteScanline(row, y)
            Next
        End Sub

    End Class

End Namespace
