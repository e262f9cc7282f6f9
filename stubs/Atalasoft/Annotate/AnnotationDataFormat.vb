' Stand-in for the annotation SDK's AnnotationDataFormat (Atalasoft.Annotate).
Namespace Atalasoft.Annotate

    ''' <summary>
    ''' The form of stored annotation data.
    ''' </summary>
    Public Enum AnnotationDataFormat
        ''' <summary>The XML packet in TIFF tag 700.</summary>
        Xmp = 0
        ''' <summary>The Wang (Imaging for Windows) data in TIFF tag 32932.</summary>
        Wang = 1
    End Enum

End Namespace
