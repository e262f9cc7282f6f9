Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.iDocSync
Imports SoldaZa.Data
Imports System.Data.Entity
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports MoreLinq

Namespace DAL
    Partial Public Class iDocExportDal

#Region "Constructors"

        ''' <summary>
        ''' The notification methods build their own context and never use this connection string.
        ''' </summary>
        Private ReadOnly _connectionString As String

        <ExcludeFromCodeCoverage>
        Public Sub New()
            ' The default constructor reads the connection string from application settings. Every
            ' DocuProDataContext query in this class opens with the stored value.
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <ExcludeFromCodeCoverage>
        Public Sub New(ByVal connectionString As String)
            ' Takes the connection string from the caller, so the DocuPro queries can run against
            ' a database other than the one in settings.
            _connectionString = connectionString
        End Sub

#End Region

#Region "iDoc Sync Notifications"

        ''' <summary>
        ''' Inserts the notification and returns the Id that the entity holds once SaveChanges has
        ''' run. Any key the database assigns on insert is therefore what the caller gets back.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AreDatabaseCalls)>
        Public Function AddIDocSyncNotification(ByVal notification As IDocSyncNotificationEntity) As Long
            Using context = New ApexProductsDataContext()
                context.IDocSyncNotificationEntities.Add(notification)
                context.SaveChanges()
            End Using

            ' Id is read from the passed entity after the context is disposed. It is a plain
            ' property of that object, so the read does not need the context.
            Return notification.Id
        End Function

        ''' <summary>
        ''' Reports whether any sync notification exists for the customer. Projecting to Id before
        ''' Any keeps the query an existence check rather than a load of whole rows.
        ''' </summary>
        Public Function DoesCustomerHaveiDocSyncHistory(customerId As Integer) As Boolean
            Using context = New ApexProductsDataContext()
                ' An empty match gives False.
                Return context.IDocSyncNotificationEntities.Where(Function(ne) ne.CustomerId = customerId).Select(Function(ne) ne.Id).Any()
            End Using
        End Function

        ''' <summary>
        ''' Reads every section and lot pair and wraps each pair in a GovernmentLot. townshipLength,
        ''' usePrefix, useSuffix and rangeLength play no part in the query and are handed unchanged
        ''' to each GovernmentLot constructor.
        ''' </summary>
        Public Function GetGovernmentLotsForExport(townshipLength As Integer, usePrefix As Boolean, useSuffix As Boolean, rangeLength As Integer) As GovernmentLots
            ' The container is created before the query, so the caller always gets an object back.
            ' With no joined rows, its Lots is an empty list.
            Dim governmentLots = New GovernmentLots()

            Using connection = New DocuProDataContext(_connectionString)
                ' This is an inner join. A section with no lot, or a lot with no section, is left
                ' out.
                Dim joined = (From trsEntity In connection.TownshipRangeSectionEntities
                              Join governmentLotEntity In connection.GovernmentLotEntities
                              On trsEntity.TownshipRangeSectionID Equals governmentLotEntity.TownshipRangeSectionID
                              Select trsEntity.Township,
                                     trsEntity.TownshipDirection,
                                     trsEntity.Range,
                                     trsEntity.RangeDirection,
                                     trsEntity.Section,
                                     governmentLotEntity.Lot,
                                     governmentLotEntity.LegalCompare).ToList()

                ' GovernmentLot is built in memory, since Entity Framework cannot translate a
                ' parameterised constructor.
                governmentLots.Lots = joined.Select(Function(j) New GovernmentLot(j.Township, j.TownshipDirection, j.Range, j.RangeDirection, j.Section, j.Lot, j.LegalCompare, townshipLength, usePrefix, useSuffix, rangeLength)).ToList()
            End Using

            Return governmentLots
        End Function

#End Region

#Region "iDoc Export"

        ''' <summary>
        ''' Returns the ids of historical index listings modified after the last sync time. No sort
        ''' or Distinct is applied, so the ids come back in the order the database returns them.
        ''' </summary>
        Public Function GetNewAndChangeHistoricalIndexIdsForiDocExport(criteria As iDocExportCriteria) As List(Of Integer)
            Dim newAndChangesIds As List(Of Integer)

            Using connection = New DocuProDataContext(_connectionString)
                Dim exportEndDate As Date

                ' Whichever branch runs, LastSyncDateTime ends up set, so the Value read in the
                ' query below cannot fail on an empty date.
                If criteria.LastSyncDateTime.HasValue Then
                    ' The window is open on both ends. For a sync time T it covers changes after T
                    ' and before T plus 100 years.
                    exportEndDate = criteria.LastSyncDateTime.Value.AddYears(100)
                Else
                    ' This writes back to the caller's criteria. With no last sync date the window
                    ' starts at this call's time, so only rows changed after now can match.
                    criteria.LastSyncDateTime = Now()
                    exportEndDate = Now.AddYears(100)
                End If

                Dim dbSet As DbSet(Of HistoricalIndexListingEntity) = connection.HistoricalIndexListingEntities
                ' Both bounds are strict. With a last sync at 10:00:00, a row modified at exactly
                ' 10:00:00 is left out and one modified at 10:00:01 is returned.
                newAndChangesIds = dbSet.Where(Function(hie) hie.LastModifiedDateTime > criteria.LastSyncDateTime.Value And hie.LastModifiedDateTime < exportEndDate).Select(Function(hie) hie.HistoricalIndexListingId).ToList()
            End Using

            Return newAndChangesIds
        End Function

        ''' <summary>
        ''' The ids of the documents changed since the last sync whose primary instrument and department
        ''' are exported to iDoc. Like the historical index ids, with no last sync date the window starts
        ''' now, written back to the criteria.
        ''' </summary>
        Public Function GetNewAndChangedDocumentIdsForiDocExport(criteria As iDocExportCriteria) As List(Of Integer)
            Dim newAndChangesIds As List(Of Integer)

            Using connection = New DocuProDataContext(_connectionString)
                Dim exportEndDate As Date

                ' The window is the same as for the historical index ids: strict bounds from the
                ' last sync time to 100 years past it, with a missing time filled in as now.
                If criteria.LastSyncDateTime.HasValue Then
                    ' The end bound is the start plus 100 years, so for any modification time
                    ' inside that span only the lower bound decides.
                    exportEndDate = criteria.LastSyncDateTime.Value.AddYears(100)
                Else
                    criteria.LastSyncDateTime = Now()
                    exportEndDate = Now.AddYears(100)
                End If

                ' Copying the value into a local makes the query capture a plain Date rather than
                ' read the nullable criteria property inside the expression.
                Dim lastSyncDateTime = criteria.LastSyncDateTime.Value
                ' The inner joins require a document instrument, an instrument and a department,
                ' so a document lacking any of them is never exported. Distinct collapses the
                ' repeats that appear when a document has more than one primary instrument row.
                newAndChangesIds = (From document In connection.DocumentEntities
                                    Join documentInstrument In connection.DocumentInstrumentEntities On document.DocumentId Equals documentInstrument.DocumentId
                                    Join instrument In connection.InstrumentEntities On documentInstrument.InstrumentId Equals instrument.InstrumentId
                                    Join department In connection.DepartmentEntities On document.DepartmentId Equals department.DepartmentId
                                    Where documentInstrument.IsPrimary AndAlso instrument.ExportToiDoc = True AndAlso department.ExportToiDoc = True AndAlso
                                        document.LastModifiedDateTime > lastSyncDateTime AndAlso document.LastModifiedDateTime < exportEndDate
                                    Order By document.DocumentId
                                    Select document.DocumentId).Distinct().ToList()
            End Using

            Return newAndChangesIds
        End Function

        ''' <summary>
        ''' The documents with all the details the iDoc export and sync send: base fields of the document
        ''' and its primary instrument, then custom fields, parties, legals, related documents, assessor
        ''' numbers, collateral, classes, fees and images, in the order in which each loader keeps what the
        ''' ones before it attached.
        ''' </summary>
        Public Function GetDocumentsForiDocSync(documentIds As List(Of Integer), resourcePath As String) As List(Of Document)
            ' ForEachThousandDocuments receives the id list and a query builder that gets a
            ' context and a group of ids. The builder's results become the working documents that
            ' the loaders below fill in.
            Dim documents = ForEachThousandDocuments(_connectionString, documentIds, Function(db, thousandDocuments)
                    ' Instrument is an inner join, so a document without a primary instrument is
                    ' dropped. Department, book type and field group are left joins through Group
                    ' Join and DefaultIfEmpty. A missing one leaves Department, BookType,
                    ' FieldGroupName or TabName unset instead of dropping the document. Contains
                    ' on the id group becomes an IN list in the SQL.
                    Dim query = From document In db.DocumentEntities
                                Join documentInstrument In db.DocumentInstrumentEntities On document.DocumentId Equals documentInstrument.DocumentId
                                Join instrument In db.InstrumentEntities On documentInstrument.InstrumentId Equals instrument.InstrumentId
                                Group Join department In db.DepartmentEntities On document.DepartmentId Equals department.DepartmentId Into departments = Group
                                From department In departments.DefaultIfEmpty()
                                Group Join bookType In db.BookTypeEntities On instrument.BookTypeId Equals bookType.BookTypeId Into bookTypes = Group
                                From bookType In bookTypes.DefaultIfEmpty()
                                Group Join fieldGroup In db.CustomFieldGroupEntities On instrument.FieldGroupId Equals fieldGroup.FieldGroupID Into fieldGroups = Group
                                From fieldGroup In fieldGroups.DefaultIfEmpty()
                                Where thousandDocuments.Contains(document.DocumentId) AndAlso documentInstrument.IsPrimary
                                Select New iDocEportTemporaryDocumentResult With {
                                    .DocumentId = document.DocumentId,
                                    .Number = document.DocumentNumber,
                                    .RecordDateTime = document.DateRecorded,
                                    .DocumentDate = document.DocumentDate,
                                    .Pages = document.Pages,
                                    .ReturnTo = document.ReturnTo,
                                    .ReturnAddress1 = document.ReturnAddressLine1,
                                    .ReturnAddress2 = document.ReturnAddressLine2,
                                    .ReturnCity = document.ReturnCity,
                                    .ReturnState = document.ReturnState,
                                    .ReturnZip = document.ReturnZip,
                                    .ReturnDate = document.DateReturned,
                                    .ValidatedDate = document.ValidatedDate,
                                    .Notes = document.Notes,
                                    .Description = document.UCCDescription,
                                    .FileNumber = document.FileNumber,
                                    .ReleasedBy = document.ReleasedBy,
                                    .InstrumentId = instrument.InstrumentId,
                                    .InstrumentName = instrument.Name,
                                    .IsInstrumentRestricted = instrument.Restricted,
                                    .Book = documentInstrument.Book,
                                    .Page = documentInstrument.Page,
                                    .VolCert = documentInstrument.VolCert,
                                    .BookType = bookType.TypeName,
                                    .Department = department.DepartmentName,
                                    .FieldGroupID = instrument.FieldGroupId,
                                    .FieldGroupName = fieldGroup.GroupName,
                                    .TabName = fieldGroup.TabName
                                }
                    ' DistinctBy runs in memory after ToList and keeps the first row per
                    ' DocumentId. A document with two primary instrument rows yields two rows
                    ' here, and only the first one the database returned survives.
                    Return query.ToList().DistinctBy(Function(item) item.DocumentId)
                End Function)

            ' Each loader takes the current collection, and its result replaces that collection. A
            ' later loader therefore sees what the earlier ones set, and dropping or reordering a
            ' call changes what the later ones receive.
            documents = _LoadCustomFields(documents)
            documents = _LoadParties(documents)
            documents = _LoadLegals(documents)
            documents = _LoadRelatedDocs(documents)
            documents = _LoadAssessorNumbers(documents)
            documents = _LoadCollateralInformation(documents)
            documents = _LoadClasses(documents)
            documents = _LoadFees(documents)
            ' resourcePath is used only by the image loader.
            documents = _LoadImages(documents, resourcePath)

            ' Projects each working result onto the public Document. Restricted, Consideration,
            ' ExpirationDate, MortgageAmount and Type are not selected by the first query, so they
            ' carry whatever the loaders set, or else their defaults. The child collections are
            ' copied with ToList, while CustomFields and Fees are assigned without a ToList call.
            Return documents.Select(Function(item) New Document With {
                                        .DocumentId = item.DocumentId, .Number = item.Number, .RecordDateTime = item.RecordDateTime,
                                        .DocumentDate = item.DocumentDate, .Pages = item.Pages, .ReturnTo = item.ReturnTo,
                                        .ReturnAddress1 = item.ReturnAddress1, .ReturnAddress2 = item.ReturnAddress2, .ReturnCity = item.ReturnCity,
                                        .ReturnState = item.ReturnState, .ReturnZip = item.ReturnZip, .ReturnDate = item.ReturnDate,
                                        .Restricted = item.Restricted, .ValidatedDate = item.ValidatedDate, .Notes = item.Notes,
                                        .Consideration = item.Consideration, .Description = item.Description, .FileNumber = item.FileNumber,
                                        .ReleasedBy = item.ReleasedBy, .ExpirationDate = item.ExpirationDate, .MortgageAmount = item.MortgageAmount,
                                        .InstrumentId = item.InstrumentId, .InstrumentName = item.InstrumentName,
                                        .IsInstrumentRestricted = item.IsInstrumentRestricted, .Book = item.Book, .Page = item.Page,
                                        .BookType = item.BookType, .Department = item.Department, .Type = item.Type, .VolCert = item.VolCert,
                                        .Parties = item.Parties.ToList(), .Legals = item.Legals.ToList(),
                                        .RelatedDocuments = item.RelatedDocuments.ToList(), .Assessors = item.Assessors.ToList(),
                                        .Collaterals = item.Collaterals.ToList(), .Classes = item.Classes.ToList(),
                                        .CustomFields = item.CustomFields, .Fees = item.Fees, .Images = item.Images.ToList()
                                    }).ToList()
        End Function

        ''' <summary>
        ''' The instruments exported to iDoc, by name.
        ''' </summary>
        Public Function GetInstrumentsForiDocExport() As iDocExportInstruments
            ' With no exported instruments, the result still holds an empty list.
            Dim instruments = New iDocExportInstruments()

            Using db = New DocuProDataContext(_connectionString)
                ' Only instruments flagged for export are listed. They are sorted by name, so
                ' callers get them in a stable order.
                instruments.Instruments = (From instrument In db.InstrumentEntities
                                           Where instrument.ExportToiDoc = True
                                           Order By instrument.Name
                                           Select New iDocExportInstrument With {.Id = instrument.InstrumentId, .Name = instrument.Name}).ToList()
            End Using

            Return instruments
        End Function

        ''' <summary>
        ''' The parties of the documents, by document and sort order, fetched 1000 documents at a time.
        ''' </summary>
        Public Function GetPartiesForDocuments(documentIds As List(Of Integer)) As List(Of DocumentParty)
            ' The builder returns a query, not a list, so the filter and the sort by document and
            ' sort order are part of the database query. The HasValue test drops parties with no
            ' document and makes the Value read safe.
            Return ForEachThousandDocuments(_connectionString, documentIds, Function(db, thousandDocuments)
                    Return From party In db.PartyEntities
                           Where party.DocumentId.HasValue AndAlso thousandDocuments.Contains(party.DocumentId.Value)
                           Order By party.DocumentId, party.SortOrder
                           Select New DocumentParty With {
                               .PartyId = party.PartyId,
                               .DocumentID = party.DocumentId.Value,
                               .PartyName = party.PartyName,
                               .PartyType = party.PartyType,
                               .SortOrder = party.SortOrder
                           }
                End Function)
        End Function

        ''' <summary>
        ''' The legal descriptions of the documents with their subdivision and city names, by document
        ''' and sort order, fetched 1000 documents at a time.
        ''' </summary>
        Public Function GetLegalsForDocuments(documentIds As List(Of Integer)) As List(Of DocumentLegal)
            ' Subdivision and city are left joins, so a legal whose subdivision or city row is
            ' missing is still returned with a null name there. The HasValue test drops legals
            ' with no document, and the remaining fields are copied straight from the legal row.
            Return ForEachThousandDocuments(_connectionString, documentIds, Function(db, thousandDocuments)
                    Return From legal In db.LegalEntities
                           Group Join subdivision In db.SubdivisionEntities On legal.SubdivisionId Equals subdivision.SubdivisionId Into subdivisions = Group
                           From subdivision In subdivisions.DefaultIfEmpty()
                           Group Join city In db.CityEntities On legal.CityId Equals city.CityId Into cities = Group
                           From city In cities.DefaultIfEmpty()
                           Where legal.DocumentId.HasValue AndAlso thousandDocuments.Contains(legal.DocumentId.Value)
                           Order By legal.DocumentId, legal.SortOrder
                           Select New DocumentLegal With {
                               .LegalId = legal.LegalId,
                               .DocumentID = legal.DocumentId.Value,
                               .Lot = legal.Lot,
                               .Block = legal.Block,
                               .Subdivision = subdivision.Name,
                               .City = city.CityName,
                               .Township = legal.Township,
                               .Range = legal.Range,
                               .Section = legal.Section,
                               .SurveyName = legal.SurveyName,
                               .AbstractNumber = legal.AbstractNumber,
                               .Legal = legal.Legal,
                               .LegalCompare = legal.LegalCompare,
                               .Notes = legal.Notes,
                               .Custom1 = legal.Custom1,
                               .Custom2 = legal.Custom2,
                               .Custom3 = legal.Custom3,
                               .SortOrder = legal.SortOrder
                           }
                End Function)
        End Function

        ''' <summary>
        ''' The custom field values of the documents, each with its field's group, name and sort order,
        ''' fetched 1000 documents at a time.
        ''' </summary>
        Public Function GetCustomFieldInformationForDocuments(documentIds As List(Of Integer)) As List(Of DocumentCustomFieldsField)
            ' Field is an inner join, so a stored value whose field definition is missing is left
            ' out. Within each document, rows follow the field's own sort order rather than the
            ' value row's.
            Return ForEachThousandDocuments(_connectionString, documentIds, Function(db, thousandDocuments)
                    Return From fieldValue In db.CustomFieldValueEntities
                           Join field In db.CustomFieldEntities On fieldValue.FieldId Equals field.FieldId
                           Where fieldValue.DocumentId.HasValue AndAlso thousandDocuments.Contains(fieldValue.DocumentId.Value)
                           Order By fieldValue.DocumentId, field.SortOrder
                           Select New DocumentCustomFieldsField With {
                               .DocumentId = fieldValue.DocumentId.Value,
                               .FieldGroupId = field.FieldGroupId,
                               .FieldName = field.FieldName,
                               .FieldValue = fieldValue.FieldValue,
                               .SortOrder = field.SortOrder
                           }
                End Function)
        End Function

        ''' <summary>
        ''' The documents the given documents relate to, by document and sort order, fetched 1000
        ''' documents at a time.
        ''' </summary>
        Private Function _GetRelatedDocumentsForDocument(documentIds As List(Of Integer)) As List(Of DocumentRelatedDocument)
            ' Reads each related-document row linked to one of the ids. Book, page and vol-cert
            ' come from the row's own related columns, not from any instrument of the related
            ' document.
            Return ForEachThousandDocuments(_connectionString, documentIds, Function(db, thousandDocuments)
                    Return From related In db.RelatedDocumentEntities
                           Where related.DocumentId.HasValue AndAlso thousandDocuments.Contains(related.DocumentId.Value)
                           Order By related.DocumentId, related.SortOrder
                           Select New DocumentRelatedDocument With {
                               .DocumentId = related.DocumentId.Value,
                               .RelatedDocumentId = related.RelatedDocumentId,
                               .RelatedDocumentNumber = related.RelatedDocumentNumber,
                               .Book = related.RelatedBook,
                               .Page = related.RelatedPage,
                               .VolCert = related.RelatedVolCert,
                               .PartialRelease = related.PartialRelease,
                               .FullRelease = related.FullRelease
                           }
                End Function)
        End Function

        ''' <summary>
        ''' Lists removals from the event log. Each event whose title mentions flagging for removal
        ''' or document deletion becomes one RemovalDocument, whose number is worked out from the
        ''' event's details and title.
        ''' </summary>
        Public Function GetRemovalsForiDocExport(lastSyncDateTime As Date?) As iDocExportRemovals
            ' The result object exists even when no events match, and then holds an empty
            ' RemovalDocuments list.
            Dim removals = New iDocExportRemovals()

            Using connection = New DocuProDataContext(_connectionString)
                ' Contains matches these phrases anywhere in the title.
                Dim query = connection.EventLogEntities.Where(Function(eventLogEntity) eventLogEntity.Title.Contains("Flagged For Removal") _
                Or eventLogEntity.Title.Contains("Document Deleted")).Select(Function(eventLogEntity) eventLogEntity)

                If lastSyncDateTime.HasValue Then
                    ' This bound is inclusive, unlike the index export's. An event stamped exactly
                    ' at the last sync is returned. With no date, every matching event is
                    ' returned.
                    query = query.Where(Function(result) result.EventDateTime >= lastSyncDateTime.Value)
                End If

                ' The rows are loaded first because the private document-number helper cannot run
                ' inside the database query.
                Dim results = query.ToList()

                ' Events are not grouped or deduplicated. A document flagged for removal and later
                ' deleted can therefore give two entries.
                removals.RemovalDocuments = results.Select(Function(result) New RemovalDocument() With {
                                                       .DocumentNumber = _DetermineDocumentNumberForRemovalDocument(result.Details, result.Title)
                                                           }).ToList()
            End Using

            Return removals
        End Function

        ''' <summary>
        ''' Copies the editable fields from the passed notification onto the stored row with the
        ''' same Id. The passed object itself is never attached, so only the seven assigned fields
        ''' change and the Id is kept.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AreDatabaseUpdates)>
        Public Sub UpdateIDocSyncNotification(ByVal notification As IDocSyncNotificationEntity)
            Using context = New ApexProductsDataContext()

                ' SingleOrDefault throws if more than one row shares the Id.
                Dim existing = context.IDocSyncNotificationEntities.Where(Function(ne) ne.Id = notification.Id).Select(Function(ne) ne).SingleOrDefault()
                ' An unknown Id is ignored and nothing is saved.
                If existing IsNot Nothing Then
                    existing.CustomerId = notification.CustomerId
                    existing.EndDateTime = notification.EndDateTime
                    existing.Message = notification.Message
                    existing.RecordCount = notification.RecordCount
                    existing.StartDateTime = notification.StartDateTime
                    existing.Success = notification.Success
                    existing.Type = notification.Type

                    ' Saves the copied values in one call, reached only when a matching row was
                    ' found.
                    context.SaveChanges()
                End If
            End Using
        End Sub

#End Region

    End Class
End Namespace
