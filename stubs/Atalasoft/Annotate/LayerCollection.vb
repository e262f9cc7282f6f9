Imports System.Collections.ObjectModel

' Stand-in for the annotation SDK's LayerCollection (Atalasoft.Annotate.UI).
Namespace Atalasoft.Annotate.UI

    ''' <summary>
    ''' The viewer's layers in page order.
    ''' </summary>
    Public Class LayerCollection
        Inherits Collection(Of LayerAnnotation)
    End Class

End Namespace
