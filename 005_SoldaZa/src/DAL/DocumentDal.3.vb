' Holds DocumentDal data-access routines that clear references to documents, sources and return
' methods, delete lookup rows, and purge a document along with its dependent rows. Each method
' opens its own DocuProDataContext from _connectionString and disposes it at the end, so no
' tracked entities or open connections carry over between calls. Some methods load entities and
' let SaveChanges write the tracked edits. Others send raw SQL through Database.ExecuteSqlCommand,
' which skips change tracking. Only DeleteDocumentEntityWithRelatedEntities groups its statements
' in an explicit transaction.
Imports System.Data.Entity
Imports SoldaZa.Data
Imports DocuProCommon.Entities
Imports DocuProCommon.Utility
Imports SoldaZa.BulkOperations
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums

Namespace DAL
    Partial Public Class DocumentDal

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ExceptionHandling)>
        Public Sub ClearDefaultReturnMethodIDOnSource(returnMethodIDToClear As Integer)
            Using docuProDataContext As New DocuProDataContext(_connectionString)
                ' Loads every source whose default return type matches the given ID. If none
                ' match, the loop does nothing and SaveChanges has nothing to write.
                Dim listOfSourceEntities = (From sourceEntity In docuProDataContext.SourceEntities
                                            Where sourceEntity.DefaultReturnTypeID = returnMethodIDToClear
                                            Select sourceEntity).ToList()

                For Each sourceEntity As SourceEntity In listOfSourceEntities
                    ' Setting the nullable foreign key to Nothing is a tracked edit, so
                    ' SaveChanges issues one UPDATE for each loaded source.
                    sourceEntity.DefaultReturnTypeID = Nothing
                Next

                docuProDataContext.SaveChanges()
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NominalCode)>
        Public Sub ClearReleasedByOnDocuments(documentsToClearReleasedByField As List(Of String))

            Using docuProDataContext As New DocuProDataContext(_connectionString)
                ' Contains on the list becomes an IN clause over document numbers, which are
                ' matched as strings. An empty list returns no rows.
                Dim listOfDocumentEntities = (From documentEntity In docuProDataContext.DocumentEntities
                                              Where documentsToClearReleasedByField.Contains(documentEntity.DocumentNumber)
                                              Select documentEntity).ToList()

                For Each documentEntity As DocumentEntity In listOfDocumentEntities
                    ' ReleasedBy is set to an empty string rather than Nothing. This matches the
                    ' raw SQL in DeleteDocumentEntityWithRelatedEntities, which also writes ''.
                    documentEntity.ReleasedBy = String.Empty
                Next

                docuProDataContext.SaveChanges()
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleSqlCommand)>
        Public Sub ClearSourceReturnMethods()
            Using docuProDataContext As New DocuProDataContext(_connectionString)
                ' TRUNCATE removes every row in the table regardless of any argument. It runs
                ' outside change tracking, and this method opens no transaction.
                docuProDataContext.Database.ExecuteSqlCommand("TRUNCATE TABLE [dbo].[SourceReturnMethods]")
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleDalCommand)>
        Public Sub DeleteBookType(bookTypeID As Integer)
            Using dbContext As New DocuProDataContext(_connectionString)
                ' SingleOrDefault returns Nothing when no row matches and throws if more than one
                ' does. A missing ID therefore makes this method a no-op.
                Dim bookTypeToDelete = (From bookType In dbContext.BookTypeEntities
                                        Where bookType.BookTypeId = bookTypeID).SingleOrDefault()

                If bookTypeToDelete IsNot Nothing Then
                    dbContext.BookTypeEntities.Remove(bookTypeToDelete)
                    dbContext.SaveChanges()
                End If
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleDalCommand)>
        Public Sub DeleteDocumentImages(documentId As Integer?)
            Using dbContext As New DocuProDataContext(_connectionString)
                Dim sql As String = "DELETE FROM Images where DocID = {0}"
                ' The {0} placeholder is sent as a SQL parameter, not spliced into the text. This
                ' method removes image rows only; the document row itself is left in place.
                dbContext.Database.ExecuteSqlCommand(sql, documentId)
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleDalCommand)>
        Public Sub DeleteDocumentLegals(documentId As Integer)
            Using dbContext As New DocuProDataContext(_connectionString)
                Dim sql As String = "DELETE FROM Legals where DocID = {0}"
                dbContext.Database.ExecuteSqlCommand(sql, documentId)
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleDalCommand)>
        Public Sub DeleteDocumentParties(documentId As Integer)
            Using dbContext As New DocuProDataContext(_connectionString)
                Dim sql As String = "DELETE FROM Parties where DocID = {0}"
                dbContext.Database.ExecuteSqlCommand(sql, documentId)
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NominalCode)>
        Public Function DeleteDocumentEntityWithRelatedEntities(documentEntity As DocumentEntity) As Boolean
            Using dbContext As New DocuProDataContext(_connectionString)
                Using transaction = dbContext.Database.BeginTransaction()
                    Try
                        ' This must run before BirthAndDeath is deleted on the next statement,
                        ' because the subquery reads that table. The scalar subquery used with =
                        ' must return at most one BirthDeathID. More than one raises a SQL error,
                        ' which the Catch turns into a rollback and a False result.
                        Dim sql As String = "UPDATE SecurityPaperPrints SET Void = 1, VoidReason = 'Document Deleted From System' WHERE TypeID = 1 AND ItemID = (SELECT BirthDeathID FROM BirthAndDeath WHERE DocID = {0})"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM BirthAndDeath WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM DocClasses WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM DocInstruments WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        ' Addresses are removed before Parties because the subquery finds them
                        ' through the party rows that the next statement deletes.
                        sql = "DELETE FROM PartyAddresses WHERE PartyID IN (SELECT PartyID FROM Parties WHERE DocID = {0})"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM Parties WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM Legals WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        ' Clears ReleasedBy on documents that this document released, using the
                        ' RelatedDocs rows. It must run before those rows are deleted below.
                        ' Example: RelatedDocs rows (DocID 10, RelatedDocID 20, Released 1) and
                        ' (10, 21, 0) clear ReleasedBy on document 20 only.
                        sql = "UPDATE Documents SET ReleasedBy = '' WHERE DocID IN (SELECT RelatedDocID FROM RelatedDocs WHERE DocID = {0} AND Released = 1)"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM RelatedDocs WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM Images WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM AssessorNumbers WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM Collateral WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM CustomFieldValues WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        ' Owners are matched through their registration's DocID, so they must go
                        ' before BusinessRegistrations is emptied on the next statement.
                        sql = "DELETE FROM BusinessRegistrationOwners WHERE EXISTS (SELECT 1 FROM BusinessRegistrations WHERE BusinessRegistrations.BusinessRegistrationID = BusinessRegistrationOwners.BusinessRegistrationID AND BusinessRegistrations.DocID = {0})"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM BusinessRegistrations WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "DELETE FROM ConcealedPistolLicenses WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        ' The Documents row is deleted only after all the child tables above are
                        ' cleared.
                        sql = "DELETE FROM Documents WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        ' The remaining statements keep their rows and reset the references to 0
                        ' instead. They still belong to the same transaction, so a failure here
                        ' also undoes the delete above.
                        sql = "UPDATE EventLog SET WorkflowTaskID = 0 WHERE ItemType = 2 AND ItemID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "UPDATE MarriageLicenses SET RecordedDocID = 0 WHERE RecordedDocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "UPDATE MarriageLicenses SET DocID = 0 WHERE DocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        sql = "UPDATE TorrensCertificates SET RecordedDocID = 0 WHERE RecordedDocID = {0}"
                        dbContext.Database.ExecuteSqlCommand(sql, documentEntity.DocumentId)

                        ' Commit is reached only if every statement ran without an exception.
                        ' Until then, none of the changes are visible as committed.
                        transaction.Commit()
                        Return True
                    Catch ex As Exception
                        transaction.Rollback()
                        Return False
                    End Try
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Delete a Return Method Entity 
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ExceptionHandling)>
        Public Sub DeleteReturnMethod(returnMethodID As Integer)
            Using dbContext As New DocuProDataContext(_connectionString)
                ' Same lookup-and-remove pattern as DeleteBookType. An unknown ID does nothing,
                ' and a duplicate ID throws from SingleOrDefault.
                Dim returnMethodToDalete = (From returnMethodEntity In dbContext.ReturnMethodEntities
                                            Where returnMethodEntity.ReturnMethodID = returnMethodID).SingleOrDefault()

                If returnMethodToDalete IsNot Nothing Then
                    dbContext.ReturnMethodEntities.Remove(returnMethodToDalete)
                    dbContext.SaveChanges()
                End If
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleDalCommand)>
        Public Sub DeleteSource(sourceID As Integer)
            Using dbContext As New DocuProDataContext(_connectionString)
                ' Only the source row is removed through the context. Any other rows that point at
                ' this source are not touched here.
                Dim sourceToDelete = (From sourceEntity In dbContext.SourceEntities
                                      Where sourceEntity.SourceID = sourceID).SingleOrDefault()

                If sourceToDelete IsNot Nothing Then
                    dbContext.SourceEntities.Remove(sourceToDelete)
                    dbContext.SaveChanges()
                End If
            End Using
        End Sub

        Public Function DoesDocumentExist(documentIdToCheck As Integer) As Boolean
            Using dbContext As New DocuProDataContext(_connectionString)
                ' Only the ID column is selected. SingleOrDefault yields 0 for a missing row, so 0
                ' stands for "not found". Example: asking for 57 when it exists returns 57, and 57
                ' <> 0 gives True.
                Dim document = (From documentEntity In dbContext.DocumentEntities
                                Where documentEntity.DocumentId = documentIdToCheck
                                Select documentEntity.DocumentId).SingleOrDefault()

                ' Assigning to the function name sets the return value. A document stored with ID
                ' 0 would be reported as missing.
                DoesDocumentExist = document <> 0
            End Using
        End Function

    End Class
End Namespace
