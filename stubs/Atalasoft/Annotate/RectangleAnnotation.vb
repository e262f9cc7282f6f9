Imports System.Drawing

' Stand-in for the annotation SDK's RectangleAnnotation (Atalasoft.Annotate.UI).
Namespace Atalasoft.Annotate.UI

    ''' <summary>
    ''' A rectangle, filled when Fill is set (a redaction when black).
    ''' </summary>
    Public Class RectangleAnnotation
        Inherits AnnotationUI

        Public Property Fill As AnnotationBrush

        Friend Overrides Sub Burn(graphics As Graphics)
            If Fill Is Nothing Then Return
            Using brush As New SolidBrush(Fill.Color)
                graphics.FillRectangle(brush, Bounds)
            End Using
        End Sub

    End Class

End Namespace
