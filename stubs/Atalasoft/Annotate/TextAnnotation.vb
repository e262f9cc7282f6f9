Imports System.Drawing

' Stand-in for the annotation SDK's TextAnnotation (Atalasoft.Annotate.UI).
Namespace Atalasoft.Annotate.UI

    ''' <summary>
    ''' Text in a box, the box filled when Fill is set; the text is drawn in black.
    ''' </summary>
    Public Class TextAnnotation
        Inherits AnnotationUI

        Public Property Fill As AnnotationBrush
        Public Property Text As String

        Friend Overrides Sub Burn(graphics As Graphics)
            If Fill IsNot Nothing Then
                Using brush As New SolidBrush(Fill.Color)
                    graphics.FillRectangle(brush, Bounds)
                End Using
            End If
            If Not String.IsNullOrEmpty(Text) Then
                Using font As New Font(FontFamily.GenericSansSerif, 12, GraphicsUnit.Pixel)
                    graphics.DrawString(Text, font, Brushes.Black, Bounds)
                End Using
            End If
        End Sub

    End Class

End Namespace
