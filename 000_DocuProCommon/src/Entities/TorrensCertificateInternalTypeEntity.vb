Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TorrensCertificateInternalTypes table.
    ''' </summary>
    Public Class TorrensCertificateInternalTypeEntity

        Public Property InternalTypeID As Integer
        Public Property Name As String

    End Class

End Namespace
