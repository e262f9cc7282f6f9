' Stand-in for the imaging SDK's ImageResults (Atalasoft.Imaging.ImageProcessing).
Namespace Atalasoft.Imaging.ImageProcessing

    ''' <summary>
    ''' What an image command gives back: the new image.
    ''' </summary>
    Public Class ImageResults

        Public Sub New(image As AtalaImage)
            Me.Image = image
        End Sub

        Public ReadOnly Property Image As AtalaImage

    End Class

End Namespace
