' Stand-in for the imaging SDK's ImageSource (Atalasoft.Imaging): a sequence of pages an encoder saves.
Namespace Atalasoft.Imaging

    ''' <summary>
    ''' Pages handed one after another to an encoder.
    ''' </summary>
    Public MustInherit Class ImageSource
        Implements IDisposable

        ''' <summary>
        ''' The pages in order; the source disposes them.
        ''' </summary>
        Friend MustOverride Function GetImages() As IEnumerable(Of AtalaImage)

        Public MustOverride Sub Dispose() Implements IDisposable.Dispose

    End Class

End Namespace
