Imports System.Drawing
Imports System.Drawing.Imaging

' Stand-in for the imaging SDK's AtalaImage (Atalasoft.Imaging): one page in memory, kept as a 32-bit
' System.Drawing bitmap with its resolution.
Namespace Atalasoft.Imaging

    ''' <summary>
    ''' One image (page) in memory.
    ''' </summary>
    Public Class AtalaImage
        Implements IDisposable

        Private _bitmap As Bitmap
        Private _resolution As Dpi

        ''' <summary>
        ''' Takes a copy of the bitmap as 32-bit ARGB; the resolution is the bitmap's.
        ''' </summary>
        Friend Sub New(bitmap As Bitmap)
            _bitmap = New Bitmap(bitmap.Width, bitmap.Height, PixelFormat.Format32bppArgb)
            Using graphics As Graphics = Graphics.FromImage(_bitmap)
                graphics.Clear(Color.White)
                graphics.DrawImage(bitmap, New Rectangle(0, 0, bitmap.Width, bitmap.Height))
            End Using
            Resolution = New Dpi(bitmap.HorizontalResolution, bitmap.VerticalResolution, ResolutionUnit.DotsPerInch)
        End Sub

        Public ReadOnly Property Width As Integer
            Get
                Return _bitmap.Width
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return _bitmap.Height
            End Get
        End Property

        Public Property Resolution As Dpi
            Get
                Return _resolution
            End Get
            Set(value As Dpi)
                _resolution = value
                Dim factor As Double = If(value.Units = ResolutionUnit.DotsPerCentimeter, 2.54, 1.0)
                If value.X > 0 AndAlso value.Y > 0 Then _bitmap.SetResolution(CSng(value.X * factor), CSng(value.Y * factor))
            End Set
        End Property

        ''' <summary>
        ''' The pixels, 32-bit ARGB (drawn on by the burn, read by the encoders).
        ''' </summary>
        Friend ReadOnly Property Bitmap As Bitmap
            Get
                Return _bitmap
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            If _bitmap IsNot Nothing Then
                _bitmap.Dispose()
                _bitmap = Nothing
            End If
        End Sub

    End Class

End Namespace
