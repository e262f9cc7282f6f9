Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The protocol an export upload uses: plain FTP or SFTP (SSH).
    ''' </summary>
    Public Enum FTPTransferMode
        FTP
        SFTP
    End Enum

End Namespace
