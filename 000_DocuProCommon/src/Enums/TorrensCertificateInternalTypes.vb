Namespace DocuProCommon.Enums

    ''' <summary>
    ''' TorrensCertificateTypes.InternalTypeID, the rows of TorrensCertificateInternalTypes; 0 is none.
    ''' </summary>
    Public Enum TorrensCertificateInternalTypes
        None = 0
    End Enum

End Namespace
