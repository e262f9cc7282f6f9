' Stores and removes rejection data: the rejection rows attached to a package, and the reason
' records those rows reference. SavePackageRejections replaces a package's rejections as a whole,
' deleting the existing ones and then inserting one row per error.
Imports System.Data.SqlTypes
Imports ERecordingModule.Domain

Namespace DataAccess.Sql
    Friend Class RejectionsProvider
        Inherits ADataHelper

        Public Function SavePackageRejections(package As IRequestPackage, status As IStatus) As Boolean
            Dim rowId As Integer = -1
            ' With a null status or a null error list, nothing is deleted and the result is False.
            ' An empty error list still deletes the existing rejections and returns False.
            If status IsNot Nothing AndAlso status.Errors IsNot Nothing Then

                DeletePackageRejections(package)

                For Each item As IRecordingError In status.Errors
                    Try
                        ' A failed insert is caught and sets rowId to -1, and the loop moves on to
                        ' the next error. The return value therefore reflects only the last error
                        ' processed.
                        rowId = Insert(Of Integer)("INSERT INTO ePackageRejections (ePackageID, DocumentSequence, eRejectionReasonID, eRejectionText) VALUES (@ePackageID, @DocumentSequence, @eRejectionReasonID, @eRejectionText) SELECT SCOPE_IDENTITY()", getPackageRejectionParameters(package, item))
                    Catch ex As Exception
                        'Be aware of this and manage as needed, not vital to stop system just becasue WebCoreValidation was run twice for one rejection.
                        rowId = -1
                    End Try
                Next
            End If
            Return rowId > 0
        End Function

        Public Sub DeletePackageRejections(package As IRequestPackage)
            Delete("DELETE FROM ePackageRejections WHERE ePackageID = @ePackageID", New List(Of IDbDataParameter) From {New Parameter("@ePackageID", package.ePackageId)})
        End Sub

        Public Function SaveRejectionReason(reason As IRecordingError) As Integer
            ' A positive id updates that reason's text and returns the same id. Otherwise a new
            ' reason row is inserted and its identity is returned.
            If reason.RejectionReasonId > 0 Then
                Update("UPDATE eRejectionReasons SET Reason = @Reason WHERE eRejectionReasonID = @eRejectionReasonID",
                       New List(Of IDbDataParameter) From {New Parameter("@eRejectionReasonID", reason.RejectionReasonId),
                                                           New Parameter("@Reason", reason.Message)})
                Return reason.RejectionReasonId
            Else
                Return Insert(Of Integer)("INSERT INTO eRejectionReasons (Reason) VALUES (@Reason) SELECT SCOPE_IDENTITY()",
                                          New List(Of IDbDataParameter) From {New Parameter("@Reason", reason.Message)})
            End If
        End Function

        Public Sub DeleteRejectionReason(reason As IRecordingError)
            ' A reason without a positive id has no stored row, so nothing is deleted.
            If reason.RejectionReasonId > 0 Then
                Delete("DELETE FROM eRejectionReasons WHERE eRejectionReasonID = @eRejectionReasonID",
                       New List(Of IDbDataParameter) From {New Parameter("@eRejectionReasonID", reason.RejectionReasonId)})
            End If
        End Sub

        Private Function getPackageRejectionParameters(package As IRequestPackage, rejection As IRecordingError)
            Dim params As New List(Of IDbDataParameter)
            params.Add(New Parameter("@ID", DbType.Int32, rejection.Id))
            params.Add(New Parameter("@ePackageID", DbType.Int32, package.ePackageId))
            params.Add(New Parameter("@eRejectionReasonID", DbType.Int32, rejection.RejectionReasonId))
            params.Add(New Parameter("@eRejectionText", DbType.String, rejection.Message))
            ' Errors with no PRIADocumentIndex value get a NULL DocumentSequence.
            params.Add(New Parameter("@DocumentSequence", DbType.Int32, If(rejection.PRIADocumentIndex.HasValue, rejection.PRIADocumentIndex.Value, SqlInt32.Null)))
            Return params
        End Function
    End Class
End Namespace
