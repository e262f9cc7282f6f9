Imports System.Collections.ObjectModel

' Stand-in for the imaging SDK's ImageCollection (Atalasoft.Imaging.WinControls): a viewer's pages.
Namespace Atalasoft.Imaging.WinControls

    ''' <summary>
    ''' The pages a viewer holds; Dispose frees them all.
    ''' </summary>
    Public Class ImageCollection
        Inherits Collection(Of AtalaImage)
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each image As AtalaImage In Me
                image.Dispose()
            Next
            Clear()
        End Sub

    End Class

End Namespace
