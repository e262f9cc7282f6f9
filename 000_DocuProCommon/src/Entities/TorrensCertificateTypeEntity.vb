Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TorrensCertificateTypes table.
    ''' </summary>
    Public Class TorrensCertificateTypeEntity

        Public Property CertificateTypeID As Integer
        Public Property CertificateTypeName As String
        Public Property Active As Boolean?
        Public Property ReportDefinitionID As Integer?
        ''' <summary>
        ''' InternalTypeID is nullable and has the same Integer type as
        ''' TorrensCertificateInternalTypeEntity.InternalTypeID, so a certificate type may have no
        ''' internal type.
        ''' </summary>
        Public Property InternalTypeID As Integer?

    End Class

End Namespace
