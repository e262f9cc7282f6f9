Imports System.Drawing

' Stand-in for the annotation SDK's AnnotationBrush (Atalasoft.Annotate).
Namespace Atalasoft.Annotate

    ''' <summary>
    ''' The fill of an annotation: a solid colour.
    ''' </summary>
    Public Class AnnotationBrush

        Public Sub New(color As Color)
            Me.Color = color
        End Sub

        Public Property Color As Color

    End Class

End Namespace
