Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

' Stand-in for the imaging SDK's ResampleCommand (Atalasoft.Imaging.ImageProcessing): scales an image to a
' new size with System.Drawing's bicubic interpolation.
Namespace Atalasoft.Imaging.ImageProcessing

    ''' <summary>
    ''' Scales an image to a given size in pixels.
    ''' </summary>
    Public Class ResampleCommand

        Private ReadOnly _size As Size

        Public Sub New(size As Size)
            If size.Width <= 0 OrElse size.Height <= 0 Then Throw New ArgumentOutOfRangeException(NameOf(size))
            _size = size
        End Sub

        ''' <summary>
        ''' A new image of the size, with the source's resolution; the source is not changed.
        ''' </summary>
        Public Function Apply(image As AtalaImage) As ImageResults
            Using scaled As New Bitmap(_size.Width, _size.Height, PixelFormat.Format32bppArgb)
                Using graphics As Graphics = Graphics.FromImage(scaled)
                    graphics.Clear(Color.White)
                    graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
                    graphics.PixelOffsetMode = PixelOffsetMode.HighQuality
                    Using attributes As New ImageAttributes()
                        attributes.SetWrapMode(WrapMode.TileFlipXY)
                        graphics.DrawImage(image.Bitmap, New Rectangle(0, 0, _size.Width, _size.Height), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes)
                    End Using
                End Using
                Dim result As New AtalaImage(scaled)
                result.Resolution = image.Resolution
                Return New ImageResults(result)
            End Using
        End Function

    End Class

End Namespace
