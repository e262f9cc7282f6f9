Imports System.Drawing

' Stand-in for the annotation SDK's HotSpotAnnotation (Atalasoft.Annotate.UI).
Namespace Atalasoft.Annotate.UI

    ''' <summary>
    ''' A clickable area; it leaves nothing on the page when burned.
    ''' </summary>
    Public Class HotSpotAnnotation
        Inherits AnnotationUI

        Friend Overrides Sub Burn(graphics As Graphics)
        End Sub

    End Class

End Namespace
