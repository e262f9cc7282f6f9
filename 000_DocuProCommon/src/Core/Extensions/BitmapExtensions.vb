Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace DocuProCommon.Core.Extensions

    ''' <summary>
    ''' Bitmap helpers for page images: reduce a page to black and white, and write it out as TIFF.
    ''' </summary>
    Public Module BitmapExtensions

        ''' <summary>
        ''' A 1 bit per pixel copy of the bitmap: a pixel whose brightness is below half is black, the rest white.
        ''' </summary>
        <Extension>
        Public Function ToBitonal(source As Bitmap) As Bitmap
            Dim result As New Bitmap(source.Width, source.Height, PixelFormat.Format1bppIndexed)
            result.SetResolution(source.HorizontalResolution, source.VerticalResolution)
            Dim rectangle As New Rectangle(0, 0, source.Width, source.Height)
            Using argb As Bitmap = source.Clone(rectangle, PixelFormat.Format32bppArgb)
                Dim sourceData = argb.LockBits(rectangle, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                Dim resultData = result.LockBits(rectangle, ImageLockMode.WriteOnly, PixelFormat.Format1bppIndexed)
                Dim sourceBytes(sourceData.Stride * source.Height - 1) As Byte
                Dim resultBytes(resultData.Stride * source.Height - 1) As Byte
                Marshal.Copy(sourceData.Scan0, sourceBytes, 0, sourceBytes.Length)
                For y = 0 To source.Height - 1
                    For x = 0 To source.Width - 1
                        Dim i = y * sourceData.Stride + x * 4
                        Dim brightness = (CInt(sourceBytes(i)) * 114 + CInt(sourceBytes(i + 1)) * 587 + CInt(sourceBytes(i + 2)) * 299) \ 1000
                        If brightness >= 128 Then
                            resultBytes(y * resultData.Stride + (x >> 3)) = resultBytes(y * resultData.Stride + (x >> 3)) Or CByte(&H80 >> (x And 7))
                        End If
                    Next
                Next
                Marshal.Copy(resultBytes, 0, resultData.Scan0, resultBytes.Length)
                argb.UnlockBits(sourceData)
                result.UnlockBits(resultData)
            End Using
            Return result
        End Function

        ''' <summary>
        ''' The bitmap written as a TIFF image into a new stream.
        ''' </summary>
        <Extension>
        Public Function ToMemoryStream(source As Bitmap) As MemoryStream
            Dim stream As New MemoryStream()
            source.Save(stream, ImageFormat.Tiff)
            Return stream
        End Function

    End Module

End Namespace
