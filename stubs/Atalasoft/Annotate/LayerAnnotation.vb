' Stand-in for the annotation SDK's LayerAnnotation (Atalasoft.Annotate.UI).
Namespace Atalasoft.Annotate.UI

    ''' <summary>
    ''' A layer of annotations, one a page.
    ''' </summary>
    Public Class LayerAnnotation

        Public ReadOnly Property Items As New List(Of AnnotationUI)

    End Class

End Namespace
