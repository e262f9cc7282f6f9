' Stand-in for the imaging SDK's TiffCompression (Atalasoft.Imaging.Codec); 2 is CCITT group 4, as the
' files take it.
Namespace Atalasoft.Imaging.Codec

    ''' <summary>
    ''' How a TIFF encoder compresses its pages.
    ''' </summary>
    Public Enum TiffCompression
        ''' <summary>LZW, pages in colour.</summary>
        [Default] = 0
        ''' <summary>No compression, pages in colour.</summary>
        NoCompression = 1
        ''' <summary>CCITT group 4 (T.6), pages in black and white.</summary>
        Group4FaxEncoding = 2
        ''' <summary>CCITT group 3 (T.4), pages in black and white.</summary>
        Group3FaxEncoding = 4
        ''' <summary>PackBits, pages in colour.</summary>
        PackBits = 5
    End Enum

End Namespace
