Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The kinds of image of an e-recording package document (ePackageImages.ImageType); no code
    ''' shows the values, so they are given in order.
    ''' </summary>
    Public Enum eRecordingImageTypes
        Original = 1
    End Enum

End Namespace
