' Builds the named field lists sent to a document API from a document's fee totals and header
' values, and inserts document, instrument, book type, return method, source and
' source-to-return-method rows. Every method that reads or writes the database opens its own data
' context from _connectionString and disposes it before returning, so no tracked state is shared
' between calls. The two field loaders append to a list the caller supplies, so the order of calls
' sets the order of fields in that list. Where the database generates a key, it is read back only
' after SaveChanges.
Imports DocuProCommon.Entities
Imports DocuProCommon.Extensions
Imports MoreLinq

Namespace DAL
Partial Public Class DocumentDal

    ''' <summary>
    ''' Appends two number fields: the document's share of a receipt's charges less its "doc" fees,
    ''' and those "doc" fees alone.
    ''' </summary>
    Private Sub _LoadDocumentAPIFeeFields(receiptId As Integer, documentId As Integer, ByRef dataFields As List(Of DocuProCommon.DocumentAPI.Document.documentSetDocumentField))
        Using context As New Data.DocuProDataContext(_connectionString)

            ' Adds up ChargeTotal over the receipt items that belong to both this receipt and this
            ' document; GetValueOrDefault turns the nullable sum into 0 when no rows match.
            Dim receiptCharges = (From ri In context.ReceiptItemEntities
                                  Join r In context.ReceiptEntities On ri.ReceiptId Equals r.ReceiptId
                                  Where r.ReceiptId = receiptId And ri.DocumentId = documentId).Sum(Function(x) x.ri.ChargeTotal).GetValueOrDefault()

            ' Adds up transaction amounts for this document whose fee item carries the label code
            ' "doc". This total is not limited to the receipt, so transactions under other
            ' receipts for the same document count too.
            Dim recipientFees = (From t In context.TransactionEntities
                                 Join fi In context.FeeItemEntities On t.FeeItemId Equals fi.FeeItemId
                                 Where fi.LabelCode = "doc" And t.DocumentId = documentId).Sum(Function(x) x.t.Amount).GetValueOrDefault()


            ' RecordingFee is whatever is left of the charges once the "doc" fees are taken out;
            ' for example, charges of 40 and doc fees of 15 give "25". If the fees are larger than
            ' the charges, the value is negative.
            dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                               .name = "RecordingFee",
                               .instance = "0",
                               .fieldType = "number",
                               .Value = (receiptCharges - recipientFees).ToString()
                               })
            dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                               .name = "DocumentFee",
                               .instance = "0",
                               .fieldType = "number",
                               .Value = recipientFees.ToString()
                               })
        End Using
    End Sub

    ''' <summary>
    ''' Appends ten fields, all with instance "0". Some inputs feed two fields: consideration goes
    ''' to Amount and SalesPrice, documentDate to DocumentDate and SaleDate, and notes to Remarks
    ''' and Notes.
    ''' </summary>
    Private Sub _LoadDocumentAPIDocumentFields(consideration As String, recordDate As DateTime?, documentDate As DateTime?, documentNumber As String, notes As String, returnAddressLine1 As String, numberOfPages As Integer, ByRef dataFields As List(Of DocuProCommon.DocumentAPI.Document.documentSetDocumentField))
        ' Consideration is passed through unchanged, so a Nothing value stays Nothing here,
        ' whereas the string fields further down replace Nothing with "".
        dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                           .name = "Amount",
                           .instance = "0",
                           .fieldType = "number",
                           .Value = consideration
                           })
        dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                           .name = "SalesPrice",
                           .instance = "0",
                           .fieldType = "number",
                           .Value = consideration
                           })
        ' A missing date becomes an empty string; a present one is formatted by the default
        ' DateTime.ToString, so its text follows the current culture.
        dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                           .name = "RecordDate",
                           .instance = "0",
                           .fieldType = "date",
                           .Value = If(recordDate.HasValue, recordDate.Value.ToString(), String.Empty)
                           })
        dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                           .name = "DocumentDate",
                           .instance = "0",
                           .fieldType = "date",
                           .Value = If(documentDate.HasValue, documentDate.Value.ToString(), String.Empty)
                           })
        ' SaleDate takes no value of its own and always repeats documentDate.
        dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                           .name = "SaleDate",
                           .instance = "0",
                           .fieldType = "date",
                           .Value = If(documentDate.HasValue, documentDate.Value.ToString(), String.Empty)
                           })
        dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                           .name = "ReceptionNumber",
                           .instance = "0",
                           .fieldType = "string",
                           .Value = If(documentNumber, "")
                           })
        dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                           .name = "Remarks",
                           .instance = "0",
                           .fieldType = "string",
                           .Value = If(notes, "")
                           })
        dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                           .name = "Notes",
                           .instance = "0",
                           .fieldType = "string",
                           .Value = If(notes, "")
                           })
        dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                           .name = "ReturnAddress",
                           .instance = "0",
                           .fieldType = "string",
                           .Value = If(returnAddressLine1, "")
                           })
        ' The page count is always a number, so this field is never empty.
        dataFields.Add(New DocuProCommon.DocumentAPI.Document.documentSetDocumentField With {
                           .name = "Pages",
                           .instance = "0",
                           .fieldType = "number",
                           .Value = numberOfPages.ToString()
                           })
    End Sub

    ''' <summary>
    ''' Inserts a single document and saves it at once, outside any transaction shared with related
    ''' rows.
    ''' </summary>
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
    Public Sub AddDocumentEntity(newDocument As DocumentEntity)
        Using context As New Data.DocuProDataContext(_connectionString)
            context.DocumentEntities.Add(newDocument)
            context.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Saves the document and its instrument, then the event log, legals and parties, in one
    ''' database transaction. If any step fails, the transaction is rolled back and nothing is kept.
    ''' The exception is then rethrown to the caller.
    ''' </summary>
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
    Public Sub AddOrUpdateDocumentEntityWithRelatedEntities(documentEntity As DocumentEntity, eventLogEntity As EventLogEntity, docInstrumentEntity As DocumentInstrumentEntity, legals As List(Of LegalEntity), grantor As PartyEntity, grantee As PartyEntity, shouldAddGrantor As Boolean, shouldAddGrantee As Boolean, shouldAddLegal As Boolean)
        Using context As New Data.DocuProDataContext(_connectionString)
            Using dbTransaction = context.Database.BeginTransaction()
                Try
                    ' A DocumentId of 0 marks a new document. Any other value is treated as an
                    ' existing row: both the document and the instrument are attached and marked
                    ' Modified, so every one of their columns is written back, and each must carry
                    ' its current key.
                    If documentEntity.DocumentId = 0 Then
                        'Add
                        context.DocumentEntities.Add(documentEntity)
                        docInstrumentEntity.DocumentId = documentEntity.DocumentId
                        context.DocumentInstrumentEntities.Add(docInstrumentEntity)
                    Else
                        'Update
                        context.DocumentEntities.Attach(documentEntity)
                        context.Entry(documentEntity).State = Entity.EntityState.Modified
                        context.DocumentInstrumentEntities.Attach(docInstrumentEntity)
                        context.Entry(docInstrumentEntity).State = Entity.EntityState.Modified
                    End If
                    ' This first save has to come before the stamping below, because a newly
                    ' inserted document only receives its generated DocumentId here; the event
                    ' log, legals and parties all copy that id.
                    context.SaveChanges()

                    eventLogEntity.ItemId = documentEntity.DocumentId
                    ' The flags alone decide which related rows are inserted. When shouldAddLegal
                    ' is True, legals must not be Nothing, because the loop walks it.
                    If (shouldAddLegal) Then
                        For Each x As LegalEntity In legals
                            x.DocumentId = documentEntity.DocumentId
                        Next
                        context.LegalEntities.AddRange(legals)
                    End If
                    ' If shouldAddGrantor is False, the grantor argument is never touched, so it
                    ' may be Nothing.
                    If (shouldAddGrantor) Then
                        grantor.DocumentId = documentEntity.DocumentId
                        context.PartyEntities.Add(grantor)
                    End If

                    If (shouldAddGrantee) Then
                        grantee.DocumentId = documentEntity.DocumentId
                        context.PartyEntities.Add(grantee)
                    End If

                    ' The event log row is always added, whichever flags are set.
                    context.EventLogEntities.Add(eventLogEntity)
                    context.SaveChanges()
                    ' Nothing is committed until the second save has succeeded, so a failure in
                    ' either save leaves no rows behind.
                    dbTransaction.Commit()
                Catch ex As Exception
                    dbTransaction.Rollback()
                    Throw
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a single instrument and saves it at once; DocumentId has to be set by the caller
    ''' first.
    ''' </summary>
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
    Public Sub AddDocumentInstrumentEntity(newDocumentInstrument As DocumentInstrumentEntity)
        Using context As New Data.DocuProDataContext(_connectionString)
            context.DocumentInstrumentEntities.Add(newDocumentInstrument)
            context.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Copies the POCO into a new entity under different property names (MaxAvailablePages into
    ''' MaxPagesPerBook, IncrementType into IncrementBy, AutoBook into AutoBookEnabled), inserts it
    ''' and returns the new key.
    ''' </summary>
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
    Public Function AddBookType(bookType As DocuProCommon.POCO.BookType) As Integer
        Dim newBookType As New BookTypeEntity With {
                .TypeName = bookType.TypeName,
                .CurrentBookName = bookType.CurrentBookName,
                .MaxPagesPerBook = bookType.MaxAvailablePages,
                .NextAvailablePage = bookType.NextAvailablePage,
                .IncrementBy = bookType.IncrementType,
                .AutoBookEnabled = bookType.AutoBook,
                .CurrentVolCertName = bookType.CurrentVolCertName,
                .AllowOverage = bookType.AllowOverage,
                .AllowSpanMultipleBooks = bookType.AllowSpanMultipleBooks,
                .AutoRoll = bookType.AutoRoll
            }

        Using context As New Data.DocuProDataContext(_connectionString)
            context.BookTypeEntities.Add(newBookType)
            context.SaveChanges()
        End Using
        ' The key is read after the context has saved and been disposed. The caller's bookType
        ' object is not updated with it.
        Return newBookType.BookTypeId
    End Function

    ''' <summary>
    ''' Inserts a return method, then writes the generated key back into the caller's POCO so the
    ''' caller can use it right away.
    ''' </summary>
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
    Public Sub AddReturnMethod(returnMethod As DocuProCommon.POCO.DocumentReturnMethod)
        Dim newReturnMethod As New ReturnMethodEntity With {
            .ReturnMethodName = returnMethod.ReturnMethodName,
            .PrintBatchReturnLabel = returnMethod.PrintBatchReturnLabel,
            .PrintReceiptReturnLabel = returnMethod.PrintReceiptReturnLabel
        }

        Using context As New Data.DocuProDataContext(_connectionString)
            context.ReturnMethodEntities.Add(newReturnMethod)
            context.SaveChanges()
        End Using
        returnMethod.ReturnMethodID = newReturnMethod.ReturnMethodID
    End Sub

    ''' <summary>
    ''' Inserts a source whose default return method is stored under DefaultReturnTypeID, then
    ''' writes the new SourceID back into the caller's object.
    ''' </summary>
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
    Public Sub AddSource(documentSource As DocuProCommon.POCO.DocumentSource)
        Dim newSource As New SourceEntity With {
            .SourceName = documentSource.SourceName,
            .DefaultReturnTypeID = documentSource.DefaultReturnMethodID
        }
        Using context As New Data.DocuProDataContext(_connectionString)
            context.SourceEntities.Add(newSource)
            context.SaveChanges()
        End Using

        documentSource.SourceID = newSource.SourceID
    End Sub

    ''' <summary>
    ''' Inserts one row linking a source to a return method. The returnTypeID argument is stored as
    ''' ReturnMethodID, and this code makes no check for an existing or duplicate link.
    ''' </summary>
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
    Public Sub AddSourceReturnMethodRecord(sourceID As Integer, returnTypeID As Integer)
        Dim newReturnMethod As New SourceReturnMethodsEntity With {
            .SourceID = sourceID,
            .ReturnMethodID = returnTypeID
        }
        Using context As New Data.DocuProDataContext(_connectionString)
            context.SourceReturnMethodsEntities.Add(newReturnMethod)
            context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
    Public Sub BulkUpdateDocuments(documents As List(Of DocumentEntity))
    End Sub

End Class
End Namespace
