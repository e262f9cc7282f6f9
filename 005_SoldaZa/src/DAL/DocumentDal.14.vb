' Updates selected columns on existing document, return-method and source rows. Each method opens
' its own DocuProDataContext on _connectionString and loads at most one row by key with
' SingleOrDefault. It copies the new values onto that row and calls SaveChanges only when the row
' was found, so an unknown key is silently ignored. A key matching more than one row makes
' SingleOrDefault throw before anything is written. The methods share no state besides the
' connection string, so they can be called in any order.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports SoldaZa.Data
Imports DocuProCommon.Enums
Imports System.Data.SqlClient

Namespace DAL
Partial Public Class DocumentDal

#Region "Update"

#Region "UpdateLastModifiedDateToNow"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub UpdateLastModifiedDateToNow(ByVal documentId As Integer)

        ' The context is disposed at End Using, so the loaded entity must not be used after the
        ' block.
        Using db As DocuProDataContext = New DocuProDataContext(_connectionString)
            Dim x = (From de As DocumentEntity In db.DocumentEntities
                     Where de.DocumentId = documentId
                     Select de).SingleOrDefault()

            If x IsNot Nothing Then
                ' Now is the local time of the machine running this code, not UTC.
                x.LastModifiedDateTime = Now
                ' Only the tracked row's changed column is written; other document fields keep
                ' their stored values.
                db.SaveChanges()
            End If
        End Using

    End Sub

#End Region

#Region "UpdateReturnMethod"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub UpdateReturnMethod(ByVal returnMethod As DocumentReturnMethod)
        Dim existingReturnMethod As New ReturnMethodEntity

        Using db As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' The query result replaces the instance created above. When no row has this ID the
            ' variable becomes Nothing, and the method returns without saving.
            existingReturnMethod = (From returnMethodEntity In db.ReturnMethodEntities Where returnMethodEntity.ReturnMethodID = returnMethod.ReturnMethodID Select returnMethodEntity).SingleOrDefault()
            If existingReturnMethod IsNot Nothing Then
                existingReturnMethod.ReturnMethodName = returnMethod.ReturnMethodName
                ' Both label flags are copied as given, so a caller must pass their current values
                ' to leave them unchanged.
                existingReturnMethod.PrintReceiptReturnLabel = returnMethod.PrintReceiptReturnLabel
                existingReturnMethod.PrintBatchReturnLabel = returnMethod.PrintBatchReturnLabel
                db.SaveChanges()
            End If
        End Using
    End Sub

#End Region

#Region "UpdateSource"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub UpdateSource(ByVal documentSource As DocumentSource)
        Dim existingSource As New SourceEntity

        Using db As DocuProDataContext = New DocuProDataContext(_connectionString)
            existingSource = (From sourceEntity In db.SourceEntities Where sourceEntity.SourceID = documentSource.SourceID Select sourceEntity).SingleOrDefault()
            If existingSource IsNot Nothing Then
                existingSource.SourceName = documentSource.SourceName
                ' The DTO's DefaultReturnMethodID is stored in the entity's DefaultReturnTypeID
                ' column. Only the name and this default are copied.
                existingSource.DefaultReturnTypeID = documentSource.DefaultReturnMethodID
                db.SaveChanges()
            End If
        End Using
    End Sub

#End Region

#Region "UpdateSVQSourceFromParentDocument"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub UpdateSVQSourceFromParentDocument(parentDocumentID As Integer, svqDocumentNumber As String)
        Using db As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Only the parent's Source value is read, not the whole row. If no document has
            ' parentDocumentID, SingleOrDefault yields the default value of Source's type, and
            ' that value is still written to the SVQ document below.
            Dim bcdSource = (From de In db.DocumentEntities Where de.DocumentId = parentDocumentID Select de.Source).SingleOrDefault()
            ' The SVQ document is matched by DocumentNumber rather than by ID. Two documents
            ' sharing that number make this line throw.
            Dim svqDocument = (From de In db.DocumentEntities Where de.DocumentNumber = svqDocumentNumber Select de).SingleOrDefault()

            If svqDocument IsNot Nothing Then
                svqDocument.Source = bcdSource
                db.SaveChanges()
            End If
        End Using
    End Sub

#End Region

#Region "UpdateDocumentReturnToSelectionName"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub UpdateDocumentReturnToSelectionName(ByVal documentId As Long, ByVal returnToSelectionName As String)

        Using db As DocuProDataContext = New DocuProDataContext(_connectionString)
            Dim existingDocument = (From documentEntity In db.DocumentEntities
                                    Where documentEntity.DocumentId = documentId
                                    Select documentEntity).SingleOrDefault()

            If existingDocument IsNot Nothing Then
                ' The value is assigned as given, so passing Nothing or an empty string overwrites
                ' the stored name. The last-modified stamp is not touched here.
                existingDocument.ReturnToSelectionName = returnToSelectionName
                db.SaveChanges()
            End If
        End Using
    End Sub

#End Region

#Region "UpdateFileNumber"
    ' Updates the File number

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub UpdateFileNumber(ByVal documentId As Integer, ByVal fileNumber As String)

        Using db As DocuProDataContext = New DocuProDataContext(_connectionString)
            Dim existingDocument = (From documentEntity In db.DocumentEntities
                                    Where documentEntity.DocumentId = documentId
                                    Select documentEntity).SingleOrDefault()

            If existingDocument IsNot Nothing Then
                ' Unlike UpdateValidationDate, this changes only FileNumber and leaves
                ' LastModifiedDateTime unchanged.
                existingDocument.FileNumber = fileNumber
                db.SaveChanges()
            End If
        End Using
    End Sub

#End Region

#Region "UpdateValidationDate"
    'Updates the Validation date and sets the
    'last modified date and last modification id of the document
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub UpdateValidationDate(ByVal documentId As Long, ByVal validationDate As Nullable(Of DateTime), ByVal userId As Integer)

        Using db As DocuProDataContext = New DocuProDataContext(_connectionString)
            Dim existingDocument = (From documentEntity In db.DocumentEntities
                                    Where documentEntity.DocumentId = documentId
                                    Select documentEntity).SingleOrDefault()

            If existingDocument IsNot Nothing Then
                ' validationDate may be Nothing, which clears the stored date. The modification
                ' stamp below is set in either case.
                existingDocument.ValidatedDate = validationDate
                existingDocument.LastModifiedDateTime = Now
                ' The caller's userId is recorded as the last modifier together with the current
                ' time, so both values change in the same SaveChanges.
                existingDocument.LastModificationId = userId
                db.SaveChanges()
            End If
        End Using
    End Sub

#End Region

#End Region

End Class
End Namespace
