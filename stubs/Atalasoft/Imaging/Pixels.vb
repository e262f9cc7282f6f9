Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

' Part of the stand-in for the imaging SDK (Atalasoft.Imaging): pixel work on 32-bit ARGB bitmaps.
Namespace Atalasoft.Imaging

    ''' <summary>
    ''' Reads and writes the pixels of 32-bit ARGB bitmaps.
    ''' </summary>
    Friend Module Pixels

        ''' <summary>
        ''' The pixels as 0xAARRGGBB values, row after row.
        ''' </summary>
        Public Function ReadArgb(bitmap As Bitmap) As Integer()
            Dim values(bitmap.Width * bitmap.Height - 1) As Integer
            Dim data As BitmapData = bitmap.LockBits(New Rectangle(0, 0, bitmap.Width, bitmap.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Try
                For y As Integer = 0 To bitmap.Height - 1
                    Marshal.Copy(IntPtr.Add(data.Scan0, y * data.Stride), values, y * bitmap.Width, bitmap.Width)
                Next
            Finally
                bitmap.UnlockBits(data)
            End Try
            Return values
        End Function

        Public Sub WriteArgb(bitmap As Bitmap, values As Integer())
            Dim data As BitmapData = bitmap.LockBits(New Rectangle(0, 0, bitmap.Width, bitmap.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Try
                For y As Integer = 0 To bitmap.Height - 1
                    Marshal.Copy(values, y * bitmap.Width, IntPtr.Add(data.Scan0, y * data.Stride), bitmap.Width)
                Next
            Finally
                bitmap.UnlockBits(data)
            End Try
        End Sub

        ''' <summary>
        ''' Black when the luminance (over white, by alpha) is below one half.
        ''' </summary>
        Public Function IsBlack(argb As Integer) As Boolean
            Dim a As Integer = (argb >> 24) And &HFF
            Dim r As Integer = (argb >> 16) And &HFF
            Dim g As Integer = (argb >> 8) And &HFF
            Dim b As Integer = argb And &HFF
            Dim luminance As Integer = (299 * r + 587 * g + 114 * b) \ 1000
            luminance = (luminance * a + 255 * (255 - a)) \ 255
            Return luminance < 128
        End Function

        Public Sub MakeBitonal(bitmap As Bitmap)
            Dim values As Integer() = ReadArgb(bitmap)
            For i As Integer = 0 To values.Length - 1
                values(i) = If(IsBlack(values(i)), &HFF000000, &HFFFFFFFF)
            Next
            WriteArgb(bitmap, values)
        End Sub

    End Module

End Namespace
