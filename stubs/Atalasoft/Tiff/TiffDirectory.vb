Imports Atalasoft.Imaging.Metadata

' Stand-in for the imaging SDK's TiffDirectory (Atalasoft.Imaging.Codec.Tiff).
Namespace Atalasoft.Imaging.Codec.Tiff

    ''' <summary>
    ''' One page (image file directory) of a TIFF file with its tags.
    ''' </summary>
    Public Class TiffDirectory

        Public ReadOnly Property Tags As New TiffTagCollection()

    End Class

End Namespace
