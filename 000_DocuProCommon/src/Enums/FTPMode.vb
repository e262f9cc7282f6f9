Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The FTP transfer type of an upload: ASCII or binary (image).
    ''' </summary>
    Public Enum FTPMode
        ASCII
        Binary
    End Enum

End Namespace
