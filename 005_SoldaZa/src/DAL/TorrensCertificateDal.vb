' Handles Torrens certificate data through DocuProDataContext. It adds certificates, finds a
' certificate's ID by its number, maps a certificate type to its internal type enum, and builds
' combo-box items from the internal types. Each method opens and disposes its own context on the
' connection string fixed at construction, so no context is shared between calls.
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports SoldaZa.Data

Namespace DAL
Public Class TorrensCertificateDal

    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ByDesign)>
    Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ByDesign)>
    Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsedBy_SeedData)>
    Public Sub AddTorrensCertificateEntity(certificateToAdd As TorrensCertificateEntity)

        Using context As New DocuProDataContext(_connectionString)
            context.TorrensCertificateEntities.Add(certificateToAdd)
            ' SaveChanges commits the entity within this call, before the context is disposed.
            context.SaveChanges()
        End Using

    End Sub

    Public Function GetCertificateID(certificateNumber As String) As Integer

        Using context As New DocuProDataContext(_connectionString)
            ' SingleOrDefault yields 0 when no certificate has this number and throws if more than
            ' one does, so a result of 0 means not found.
            Dim result = (From tce In context.TorrensCertificateEntities Where tce.CertificateNumber = certificateNumber Select tce.CertificateID).SingleOrDefault
            Return result
        End Using

    End Function

    Public Function GetCertificateInternalTypeForCertificateType(certificateTypeId As Integer) As TorrensCertificateInternalTypes

        ' Nothing is the enum's zero value. It is returned when no type row matches or when the
        ' row's InternalTypeID is null.
        Dim result As TorrensCertificateInternalTypes = Nothing

        Using context As New DocuProDataContext(_connectionString)
            Dim internalTypeID = (From certificateTypeEntity In context.TorrensCertificateTypeEntities Where certificateTypeEntity.CertificateTypeID = certificateTypeId Select selectedInternalTypeID = certificateTypeEntity.InternalTypeID).SingleOrDefault
            If internalTypeID.HasValue = True Then
                result = CType(internalTypeID, TorrensCertificateInternalTypes)
            End If
        End Using

        Return result

    End Function

    Public Function GetCertificateTypesForSelection() As List(Of POCO.Lookups.StandardComboBoxItem)

        Using context As New DocuProDataContext(_connectionString)

            ' The items come from the internal type rows, with InternalTypeID as the value rather
            ' than a certificate type ID. ToList builds the list before the context is disposed.
            Dim result = (From certificateTypeTypeEntity In context.TorrensCertificateInternalTypeEntities Order By certificateTypeTypeEntity.Name
                Select New POCO.Lookups.StandardComboBoxItem With {.DisplayText = certificateTypeTypeEntity.Name, .Value = certificateTypeTypeEntity.InternalTypeID}).ToList

            Return result
        End Using

    End Function

End Class
End Namespace
