' Stand-in for the imaging SDK's TiffTagID (Atalasoft.Imaging.Metadata): the numbers of the TIFF tags (the
' TIFF 6.0 specification's); any other tag number converts to it as well.
Namespace Atalasoft.Imaging.Metadata

    ''' <summary>
    ''' The number of a TIFF tag.
    ''' </summary>
    Public Enum TiffTagID
        NewSubfileType = 254
        ImageWidth = 256
        ImageLength = 257
        BitsPerSample = 258
        Compression = 259
        PhotometricInterpretation = 262
        StripOffsets = 273
        SamplesPerPixel = 277
        RowsPerStrip = 278
        StripByteCounts = 279
        XResolution = 282
        YResolution = 283
        ResolutionUnit = 296
        XmpData = 700
        WangAnnotation = 32932
    End Enum

End Namespace
