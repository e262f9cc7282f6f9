Imports System.Drawing

' Stand-in for the annotation SDK's AnnotationUI (Atalasoft.Annotate.UI): the base of the annotations.
Namespace Atalasoft.Annotate.UI

    ''' <summary>
    ''' One annotation on a page: where it is, its size in pixels, when it was made.
    ''' </summary>
    Public MustInherit Class AnnotationUI

        Public Property Location As PointF
        Public Property Size As SizeF
        Public Property CreationTime As DateTime
        ''' <summary>Degrees clockwise about the top-left corner.</summary>
        Public Property Rotation As Single

        ''' <summary>
        ''' Draws the annotation into the page (the burn).
        ''' </summary>
        Friend MustOverride Sub Burn(graphics As Graphics)

        Friend ReadOnly Property Bounds As RectangleF
            Get
                Return New RectangleF(Location, Size)
            End Get
        End Property

    End Class

End Namespace
