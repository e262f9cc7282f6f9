Imports System.Collections.ObjectModel

' Stand-in for the annotation SDK's LayerCollection (Atalasoft.Annotate.UI).
Namespace Atalasoft.Annotate.UI

    ''' <summary>
    ''' The viewer's layers in page order.
    ''' </summary>
    Public Class LayerCollection
        Inherits Collection(Of LayerAnnotation)

        ''' <summary>
        ''' Puts the layer at that place; past the end, at the end.
        ''' </summary>
        Public Shadows Sub Insert(index As Integer, item As LayerAnnotation)
            MyBase.Insert(Math.Min(Math.Max(index, 0), Count), item)
        End Sub

    End Class

End Namespace
