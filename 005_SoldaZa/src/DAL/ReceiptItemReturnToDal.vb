' Stores, reads, updates and deletes return-to address records linked to receipt items. Each
' method builds and disposes its own data context from the connection string, so no context or
' state is shared between calls. Reads and deletes find a record by its receipt item id and act
' only on the first match, while updates find it by the record's own id.
Imports DocuProCommon.Enums
Imports SoldaZa.Data
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities

Namespace DAL

#Region "ReceiptItemReturnTo"

Public Class ReceiptItemReturnToDal

    ''' <summary>
    ''' Set once at construction and used by every method to open a fresh context.
    ''' </summary>
    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotImplemented)>
    Public Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotImplemented)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.MissingUnitTest)>
    Public Function AddReceiptItemReturnTo(returnEntity As ReceiptItemReturnToEntity) As Integer
        Using context As New DocuProDataContext(_connectionString)
            context.ReceiptItemReturnToEntities.Add(returnEntity)
            context.SaveChanges()
        End Using
        ' Read after SaveChanges, so any key the save writes back to the entity is the one
        ' returned.
        Return returnEntity.ReceiptItemReturnToID
    End Function

    Public Function GetByReceiptItemId(receiptItemId As Integer) As ReceiptItemReturnToEntity
        Using _context As New DocuProDataContext(_connectionString)
            ' Returns Nothing when no record matches; if several share the receipt item id, only
            ' the first is returned, with no ordering applied.
            Return _context.ReceiptItemReturnToEntities.Where(Function(items) items.ReceiptItemID = receiptItemId).FirstOrDefault()
        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DeletesData)>
    Public Sub DeleteReceiptItemReturnTo(receiptItemId As Integer)
        Using context As New DocuProDataContext(_connectionString)

            Dim returnToRemove = context.ReceiptItemReturnToEntities.Where(Function(items) items.ReceiptItemID = receiptItemId).FirstOrDefault()

            ' A missing record makes the call a silent no-op, with nothing saved.
            If returnToRemove IsNot Nothing Then
                context.ReceiptItemReturnToEntities.Remove(returnToRemove)
                context.SaveChanges()
            End If

        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UpdatesData)>
    Public Sub UpdateReceiptItemReturnTo(returnEntity As ReceiptItemReturnToEntity)
        Using context As New DocuProDataContext(_connectionString)
            ' Matches on the record id rather than the receipt item id, which lets the
            ' ReceiptItemID itself be changed below.
            Dim returnEntityToUpdate = context.ReceiptItemReturnToEntities.FirstOrDefault(Function(items) items.ReceiptItemReturnToID = returnEntity.ReceiptItemReturnToID)

            ' With no match nothing is saved; otherwise only the nine copied fields change and all
            ' other columns keep their stored values.
            If returnEntityToUpdate IsNot Nothing Then
                returnEntityToUpdate.Name = returnEntity.Name
                returnEntityToUpdate.Address1 = returnEntity.Address1
                returnEntityToUpdate.Address2 = returnEntity.Address2
                returnEntityToUpdate.City = returnEntity.City
                returnEntityToUpdate.State = returnEntity.State
                returnEntityToUpdate.Zip = returnEntity.Zip
                returnEntityToUpdate.Source = returnEntity.Source
                returnEntityToUpdate.ReturnMethod = returnEntity.ReturnMethod
                returnEntityToUpdate.ReceiptItemID = returnEntity.ReceiptItemID

                context.SaveChanges()
            End If
        End Using
    End Sub


End Class

#End Region

End Namespace
