Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The viewers whose default zoom a workstation keeps (document, book vault, historical index).
    ''' </summary>
    Public Enum DefaultZoomTypes
        View
        ViewBB
        ViewHI
    End Enum

End Namespace
