Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TorrensCertificates table.
    ''' </summary>
    Public Class TorrensCertificateEntity

        ''' <summary>
        ''' CertificateID is an Integer key; TorrensMemorialEntity refers to a certificate by a
        ''' non-nullable Integer CertificateId, while TorrensTransferEntity uses nullable Integer
        ''' ids.
        ''' </summary>
        Public Property CertificateID As Integer
        Public Property CertificateNumber As String
        Public Property CreatedByUser As String
        Public Property Owner As String
        Public Property OwnerAddress As String
        Public Property OwnerCity As String
        Public Property OwnerCounty As String
        Public Property OwnerType As String
        Public Property OwnerZip As String
        Public Property FileNumber As String
        Public Property Volume As String
        Public Property Page As String
        Public Property TypeReferenceNumber As String
        Public Property DeedDocumentID As Integer?
        Public Property CertificateDate As DateTime?
        ''' <summary>
        ''' CertificateType, Status and ConsiderationType are stored as strings, not as the Integer
        ''' ids of TorrensCertificateTypeEntity or TorrensConsiderationTypeEntity, so no link is
        ''' enforced here.
        ''' </summary>
        Public Property CertificateType As String
        Public Property OwnerState As String
        Public Property ConsiderationType As String
        Public Property Consideration As Decimal?
        Public Property Legal As String
        Public Property Status As String
        Public Property CancelledDate As DateTime?
        Public Property CancelledByUser As String
        Public Property RecordedDocID As Integer?
        Public Property Notes As String
        ''' <summary>
        ''' AutoUpdateDocument is a nullable Boolean, so Nothing is a third state apart from True
        ''' and False.
        ''' </summary>
        Public Property AutoUpdateDocument As Boolean?
        Public Property LastModDateTime As DateTime?

    End Class

End Namespace
