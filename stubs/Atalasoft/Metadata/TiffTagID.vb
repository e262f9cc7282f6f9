' Stand-in for the imaging SDK's TiffTagID (Atalasoft.Imaging.Metadata): the numbers of the TIFF tags (the
' TIFF 6.0 specification's); any other tag number converts to it as well.
Namespace Atalasoft.Imaging.Metadata

    ''' <summary>
    ''' The number of a TIFF tag.
    ''' </summary>
    Public Enum TiffTagID
        PhotometricInterpretation = 262
        WangAnnotation = 32932
    End Enum

End Namespace
