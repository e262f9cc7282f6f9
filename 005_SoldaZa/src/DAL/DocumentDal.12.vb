' Runs three read-only queries, each opening its own DocuProDataContext from _connectionString and
' disposing it before returning. One lists documents with their department names, filtered by date
' and department. The other two answer yes/no questions about whether a document has receipt items
' or active checkouts.
Imports DocuPro.Common
Imports SoldaZa.Data
Imports DocuProCommon.Entities
Imports System.Data.Entity
Imports DocuProCommon.Criteria
Imports System.Data.SqlClient
Imports SoldaZa.Utility
Imports DocuProSecUtil
Imports MoreLinq
Imports DocuProCommon.POCO
Imports System.Data.OleDb
Imports System.Data.Entity.SqlServer
Imports System.Data.Entity.Validation
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices.WindowsRuntime

Namespace DAL
Partial Public Class DocumentDal

    Public Function GetDocumentsByDateDepartment(recordDateStart As Date?, recordDateEnd As Date?, departments As List(Of Integer)) As List(Of DocuProCommon.POCO.DocumentDatesAndDepartment)
        Using db As New DocuProDataContext(_connectionString)
            Dim query = From documentEntity In db.DocumentEntities
                        Join departmentEntity In db.DepartmentEntities On documentEntity.DepartmentId Equals departmentEntity.DepartmentId
                        Where (recordDateStart Is Nothing OrElse documentEntity.DateRecorded >= recordDateStart) And (recordDateEnd Is Nothing OrElse documentEntity.DateRecorded <= recordDateEnd)
            ' departments must not be Nothing, because Count is read. An empty list applies no
            ' department filter.
            If departments.Count > 0 Then
                query = query.Where(Function(q) departments.Contains(q.documentEntity.DepartmentId))
            End If
            ' ToList runs the query while the context is still open, so the returned objects are
            ' complete before disposal.
            Dim returnSet = query.Select(Function(q) New DocumentDatesAndDepartment() With {.RecordDateTime = q.documentEntity.DateRecorded, .ReturnedDate = q.documentEntity.DateReturned, .Department = q.departmentEntity.DepartmentName, .IsElectronic = q.documentEntity.IsERecorded}).ToList
            Return returnSet
        End Using
    End Function

    Public Function IsDocumentAssociatedWithReceipt(documentIdToCheck As Integer) As Boolean
        Using db As New DocuProDataContext(_connectionString)
            ' This is true when at least one receipt item references the document.
            Dim returnSet = (From rie In db.ReceiptItemEntities
                             Where rie.DocumentId = documentIdToCheck).Select(Function(rie) rie.DocumentId).Any()
            Return returnSet
        End Using
    End Function

    Public Function IsDocumentCheckedOut(criteria As DocumentCheckoutCriteria) As Boolean
        Using db As New DocuProDataContext(_connectionString)
            ' A checkout counts as active only if it is not checked in and ExpiresOn is now or
            ' later. Because of the inner join, a checkout whose user row is missing never counts.
            Dim dataItemsSource = From dc In db.DocumentCheckoutEntities
                                  Join u In db.UserEntities On dc.UserID Equals u.UserId
                                  Where dc.DocumentID = criteria.DocumentId And dc.ExpiresOn >= Now() And dc.CheckedIn = False


            If criteria.IgnoreSelfCheckout Then
                ' A checkout is dropped only when application, user and workstation all match the
                ' caller's. If just the workstation differs, it still counts as checked out.
                dataItemsSource = dataItemsSource.Where(Function(d) Not (d.dc.ApplicationId = criteria.ApplicationId) OrElse Not (d.dc.UserID = criteria.UserId) OrElse Not (d.dc.Workstation = criteria.MachineName))
            End If
            Return dataItemsSource.Any
        End Using
    End Function

End Class
End Namespace
