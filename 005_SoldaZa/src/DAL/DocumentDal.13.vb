' Answers yes-or-no questions about documents, return methods, sources and the print queue, and
' also empties the document data and sets a document's returned date. Each method opens its own
' data context from _connectionString and disposes it before returning, so the methods share no
' state and can be called in any order. The existence checks all filter a table and return whether
' any row matches. The truncate method runs a fixed series of SQL statements in one transaction
' and reports failure as a message string rather than an exception.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports DocuProCommon

Namespace DAL
Partial Public Class DocumentDal


    ''' <summary>
    ''' Both the number and the department must match. For example, number "A-1" stored only under
    ''' department 3 gives True for department 3 and False for department 4.
    ''' </summary>
    Public Function IsDocumentNumberInUseForDepartment(ByVal documentNumberToCheck As String, departmentId As Integer) As Boolean

        Using ctx As New Data.DocuProDataContext(_connectionString)

            Return (From documentEntity In ctx.DocumentEntities
                    Where documentEntity.DocumentNumber = documentNumberToCheck And documentEntity.DepartmentId = departmentId
                    Select documentEntity.DocumentNumber).
                Any()
        End Using

    End Function


    ''' <summary>
    ''' idToIgnore leaves out the record being edited, so saving a return method under its own name
    ''' is not counted as a duplicate. Method 5 named "Mail" checked with idToIgnore 5 gives False,
    ''' and with idToIgnore 7 gives True.
    ''' </summary>
    Public Function IsDocumentReturnMethodNameUsed(returnMethodName As String, idToIgnore As Integer) As Boolean

        Using ctx As New Data.DocuProDataContext(_connectionString)

            Return (From sourceEntity In ctx.ReturnMethodEntities
                    Where sourceEntity.ReturnMethodName = returnMethodName And sourceEntity.ReturnMethodID <> idToIgnore
                    Select sourceEntity.ReturnMethodID).
                Any()
        End Using

    End Function


    ''' <summary>
    ''' Uses the same name-check pattern as the return method check, applied to sources, with
    ''' sourceIdToIgnore leaving out the source being edited.
    ''' </summary>
    Public Function IsDocumentSourceNameUsed(sourceName As String, sourceIdToIgnore As Integer) As Boolean
        Using ctx As New Data.DocuProDataContext(_connectionString)

            Return (From sourceEntity In ctx.SourceEntities
                    Where sourceEntity.SourceName = sourceName And sourceEntity.SourceID <> sourceIdToIgnore
                    Select sourceEntity.SourceID).
                Any()
        End Using

    End Function


    ''' <summary>
    ''' Gives True when at least one print queue item references the document, and False when none
    ''' do.
    ''' </summary>
    Public Function IsDocumentInPublicPrintQueue(ByVal documentId As Integer) As Boolean

        Using ctx As New Data.DocuProDataContext(_connectionString)

            Return (From printQueue In ctx.PrintQueueItemEntities
                    Where printQueue.DocumentID = documentId
                    Select printQueue.PrintQueueID).
                Any()
        End Using

    End Function


    ''' <summary>
    ''' The join links each queue item to its document, so the result is True when any document of
    ''' the receipt is queued. A receipt with no documents, or none queued, gives False.
    ''' </summary>
    Public Function IsAnyReceiptDocumentInPublicPrintQueue(ByVal receiptId As Integer) As Boolean
        Using ctx As New Data.DocuProDataContext(_connectionString)

            Return (From printQueue In ctx.PrintQueueItemEntities
                    Join documents In ctx.DocumentEntities
                    On printQueue.DocumentID Equals documents.DocumentId
                    Where documents.ReceiptId = receiptId
                    Select printQueue.PrintQueueID).
                Any()
        End Using

    End Function

    <Core.Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.Delete)>
    Public Function TruncateDocumentDataWithChildren() As String
        ' An empty string means every statement ran and was committed. Otherwise this holds the
        ' message of the failure.
        Dim exception = String.Empty

        Using ctx As New Data.DocuProDataContext(_connectionString)
            ' All statements share one transaction, so a failure part way through rolls back the
            ' statements already run instead of leaving the tables partly emptied.
            Using tran = ctx.Database.BeginTransaction()

                Try

                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [AssessorNumbers]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [AutoIndexEntryLocations]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [AutoIndexFieldEntries]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [AutoIndexPrompts]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [BirthAndDeath]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [BusinessRegistrationOwners]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [BusinessRegistrations]")

                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [Checkouts]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [Collateral]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [ConcealedPistolLicenses]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [CustomFieldValues]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [DocClasses]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [DocInstruments]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [DocumentCheckout]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [ePackageDocuments]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [ePackageDocumentTaxes]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [eRecording]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [EventLog]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [EventLogReceiptDetails]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [Images]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [Legals]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [MarriageWitnesses]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [MarriagePartyRaces]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [MarriagePartyParents]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [MarriageLicenses]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [Parties]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [PartyAddresses]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [PT55]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [ReceiptItems]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [ReceiptItemReturnTos]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [ReceiptInputs]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [RecordSyncQueue]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [RelatedDocs]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [TitlesEventLog]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [Titles]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [TitleLiens]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [TorrensCertificates]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [TorrensMemorials]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [TorrensTransfers]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [Transactions]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [UserPrints]")
                    ' This table is emptied with DELETE rather than TRUNCATE, so the next line
                    ' reseeds its identity to restart numbering from the reseed value.
                    ctx.Database.ExecuteSqlCommand("DELETE FROM [MarriageParties]")
                    ctx.Database.ExecuteSqlCommand("DBCC CHECKIDENT('MarriageParties', RESEED, 0)")

                    ' SQL Server refuses to TRUNCATE a table that a foreign key references. This
                    ' constraint is therefore dropped before Documents is truncated and recreated
                    ' right after. Its child table PrintQueueItems is emptied first.
                    ctx.Database.ExecuteSqlCommand("ALTER TABLE [PrintQueueItems] DROP CONSTRAINT FK_PrintQueueItems_Documents")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [PrintQueueItems]")
                    ctx.Database.ExecuteSqlCommand("TRUNCATE TABLE [Documents]")
                    ' The constraint is recreated WITH CHECK while both tables are empty, so no
                    ' existing rows can fail validation. The next line then enables it.
                    ctx.Database.ExecuteSqlCommand("ALTER TABLE [dbo].[PrintQueueItems] WITH CHECK ADD CONSTRAINT [FK_PrintQueueItems_Documents] FOREIGN KEY([DocumentID]) REFERENCES [dbo].[Documents] ([DocID])")
                    ctx.Database.ExecuteSqlCommand("ALTER TABLE [dbo].[PrintQueueItems] CHECK CONSTRAINT [FK_PrintQueueItems_Documents]")

                    ' PrintQueue and Receipts are cleared with DELETE and reseeded, following the
                    ' same pattern as MarriageParties.
                    ctx.Database.ExecuteSqlCommand("DELETE FROM [PrintQueue]")
                    ctx.Database.ExecuteSqlCommand("DBCC CHECKIDENT('PrintQueue', RESEED, 0)")

                    ctx.Database.ExecuteSqlCommand("DELETE FROM [Receipts]")
                    ctx.Database.ExecuteSqlCommand("DBCC CHECKIDENT('Receipts', RESEED, 0)")

                    tran.Commit()
                Catch ex As Exception

                    ' Rolling back undoes everything this transaction executed. The error is
                    ' returned as text rather than rethrown, so callers must inspect the returned
                    ' string.
                    tran.Rollback()
                    exception = ex.Message
                End Try

            End Using
        End Using

        Return exception
    End Function

    <Core.Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.UpdatedUnused)>
    Public Sub UpdateDateReturned(documentId As Long, dateReturned As Date?, userId As Integer)

        Using ctx As New Data.DocuProDataContext(_connectionString)

            ' SingleOrDefault gives Nothing when no document has this id, and throws if more than
            ' one does.
            Dim entityToUpdate = (From documentEntity In ctx.DocumentEntities
                    Where documentEntity.DocumentId = documentId
                    Select documentEntity).
                SingleOrDefault()

            ' An unknown id is ignored silently, and nothing is saved.
            If entityToUpdate IsNot Nothing Then

                entityToUpdate.DateReturned = dateReturned
                ' The modification stamp uses the local clock of the machine running this code,
                ' together with the id of the user making the change.
                entityToUpdate.LastModifiedDateTime = Now
                entityToUpdate.LastModificationId = userId

                ' Only the three changed fields are written, and only for the entity loaded by
                ' this context.
                ctx.SaveChanges()
            End If
        End Using

    End Sub

End Class
End Namespace
