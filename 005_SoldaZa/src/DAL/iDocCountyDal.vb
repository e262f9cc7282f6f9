' Provides data access to the iDocCounty database through an Entity Framework context: lookups of
' documents, images, historical index listings and options, plus inserts, updates and deletes.
' Each public method opens its own Data.iDocCountyDataContext from the stored connection string
' and disposes it before returning. Returned entities are therefore detached, and no state is
' shared between calls beyond that string. Updates re-attach a detached entity and mark it
' Modified, while deletes use parameterised SQL rather than tracked entities. The document-level
' methods run inside one database transaction and report failure as a returned error string; the
' single-row insert, update and delete methods let exceptions propagate to the caller.
Imports System.Data.Entity
Imports DocuProCommon.Entities.iDocCounty

Namespace DAL
Public Class iDocCountyDal

    ''' <summary>
    ''' The only state of the class. Each public method builds a fresh context from it, so one
    ''' instance can serve many calls without carrying tracked entities between them.
    ''' </summary>
    Private ReadOnly _connectionString As String

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage>
    Public Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.Database)>
    Public Function ExcludeDocumentFromPublicViewing(ByVal documentId As Integer) As String
        Dim errorMessage As String = String.Empty
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)

            Using dbContextTransaction As Entity.DbContextTransaction = Context.Database.BeginTransaction()
                Try
                    Dim iDocDocument As DocumentEntity = Context.DocumentEntities.SingleOrDefault(Function(item) item.DocumentId = documentId)
                    Dim imageEntities As List(Of ImageEntity) = (From ie In Context.ImageEntities Where ie.DocId = documentId Select ie).ToList()


                    Context.SaveChanges()
                    dbContextTransaction.Commit()
                Catch x As Exception
                    dbContextTransaction.Rollback()
                    errorMessage = x.ToString()
                End Try
            End Using
        End Using
        Return errorMessage
    End Function

    ''' <summary>
    ''' Returns Nothing when no document has this id. SingleOrDefault throws if more than one row
    ''' matches.
    ''' </summary>
    Public Function GetDocument(ByVal documentId As Integer) As DocuProCommon.Entities.iDocCounty.DocumentEntity
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Dim iDocDocument As DocuProCommon.Entities.iDocCounty.DocumentEntity = (From de In Context.DocumentEntities Where de.DocumentId = documentId Select de).SingleOrDefault
            Return iDocDocument
        End Using
    End Function

    ''' <summary>
    ''' Treats document number plus department as the identifying pair. Returns Nothing when nothing
    ''' matches and throws if the pair matches several rows.
    ''' </summary>
    Public Function GetDocument(ByVal documentNumber As String, ByVal departmentName As String) As DocuProCommon.Entities.iDocCounty.DocumentEntity
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Dim iDocDocument As DocuProCommon.Entities.iDocCounty.DocumentEntity = (From de In Context.DocumentEntities
                                                                             Where de.DocumentNumber = documentNumber _
                                                                               And de.Department = departmentName
                                                                             Select de).SingleOrDefault
            Return iDocDocument
        End Using
    End Function

    ''' <summary>
    ''' Returns documents whose LastModifiedDate is strictly later than the argument; rows with no
    ''' LastModifiedDate are never returned. InsertDocument and UpdateDocument stamp that field with
    ''' Now, so a document written at exactly the cutoff instant is excluded.
    ''' </summary>
    Public Function GetDocumentsForDocumentAlerts(ByVal lastModifiedDate As Date) As List(Of DocuProCommon.Entities.iDocCounty.DocumentEntity)
        Dim iDocDocuments As List(Of DocuProCommon.Entities.iDocCounty.DocumentEntity) = New List(Of DocuProCommon.Entities.iDocCounty.DocumentEntity)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            ' Parties and AssessorNumbers are eager-loaded because the context is disposed before
            ' the caller reads the list. The other navigation collections are not loaded here.
            iDocDocuments = (From de In Context.DocumentEntities.Include("Parties").Include("AssessorNumbers") Where de.LastModifiedDate.HasValue AndAlso de.LastModifiedDate.Value > lastModifiedDate Select de).ToList()
        End Using
        Return iDocDocuments
    End Function

    ''' <summary>
    ''' Matches on DocumentProDocumentId rather than the local DocumentId and returns Nothing when
    ''' absent.
    ''' </summary>
    Public Function GetDocumentByDocumentProID(ByVal documentProDocumentId As Integer) As DocuProCommon.Entities.iDocCounty.DocumentEntity
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Dim iDocDocument As DocuProCommon.Entities.iDocCounty.DocumentEntity = (From de In Context.DocumentEntities Where de.DocumentProDocumentId = documentProDocumentId Select de).SingleOrDefault
            Return iDocDocument
        End Using
    End Function

    ''' <summary>
    ''' Projects only DocumentId, so a missing document yields 0, the Integer default, rather than
    ''' Nothing. Callers must read 0 as "not found".
    ''' </summary>
    Public Function GetDocumentId(ByVal documentNumber As String, ByVal departmentName As String) As Integer
        Dim iDocDocumentID As Integer
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            iDocDocumentID = (From de In Context.DocumentEntities
                              Where de.DocumentNumber = documentNumber _
                                And de.Department = departmentName
                              Select de.DocumentId).SingleOrDefault()
        End Using
        Return iDocDocumentID
    End Function

    ''' <summary>
    ''' Same projection pattern: returns 0 when no document carries this DocumentProDocumentId.
    ''' </summary>
    Public Function GetDocumentIdByDocumentProID(ByVal documentProDocumentId As Integer) As Integer
        Dim iDocDocumentID As Integer
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            iDocDocumentID = (From de In Context.DocumentEntities Where de.DocumentProDocumentId = documentProDocumentId Select de.DocumentId).SingleOrDefault()
        End Using
        Return iDocDocumentID
    End Function

    ''' <summary>
    ''' Returns an empty list, not Nothing, when the document has no images.
    ''' </summary>
    Public Function GetDocumentImages(ByVal iDocDocumentID As Integer) As List(Of ImageEntity)
        Dim iDocImages As List(Of ImageEntity)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            iDocImages = (From ie In Context.ImageEntities Where ie.DocId = iDocDocumentID Select ie).ToList
        End Using
        Return iDocImages
    End Function

    ''' <summary>
    ''' Works the same way for historical index images: returns an empty list when the listing has
    ''' none.
    ''' </summary>
    Public Function GeHistoricalIndextImages(ByVal historicalIndexId As Integer) As List(Of HistoricalIndexImageEntity)
        Dim iDocImages As List(Of HistoricalIndexImageEntity)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            iDocImages = (From ie In Context.HistoricalIndexImageEntities Where ie.HistoricalIndexId = historicalIndexId Select ie).ToList
        End Using
        Return iDocImages
    End Function

    ''' <summary>
    ''' Identifies a listing by parent id and name together. Returns Nothing when absent and throws
    ''' if several rows share both values.
    ''' </summary>
    Public Function GetHistoricalIndexListing(ByVal parentId As Integer?, ByVal name As String) As DocuProCommon.Entities.iDocCounty.HistoricalIndexEntity
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Dim iDochic As DocuProCommon.Entities.iDocCounty.HistoricalIndexEntity = (From hie In Context.HistoricalIndexEntities
                                                                               Where hie.ParentId = parentId _
                                                                                 And hie.Name = name
                                                                               Select hie).SingleOrDefault
            Return iDochic
        End Using
    End Function

    ''' <summary>
    ''' The arguments run name then parentId, the reverse of GetHistoricalIndexListing. Returns 0
    ''' when no listing matches.
    ''' </summary>
    Public Function GetHistoricalIndexListingId(ByVal name As String, ByVal parentId As Integer?) As Integer
        Dim iDochicId As Integer
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            iDochicId = (From hie In Context.HistoricalIndexEntities
                         Where hie.ParentId = parentId _
                             And hie.Name = name
                         Select hie.HistoricalIndexId).SingleOrDefault()
            Return iDochicId
        End Using
    End Function

    ''' <summary>
    ''' Compares the argument with HistoricalIndexId, the listing's own id column, and returns
    ''' Nothing when absent.
    ''' </summary>
    Public Function GetHistoricalIndexListingByDocumentProListingId(ByVal documentProListingId As Integer) As HistoricalIndexEntity
        Dim iDochic As HistoricalIndexEntity
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            iDochic = (From hie In Context.HistoricalIndexEntities Where hie.HistoricalIndexId = documentProListingId Select hie).SingleOrDefault
        End Using
        Return iDochic
    End Function

    ''' <summary>
    ''' Returns the argument itself when a listing with that HistoricalIndexId exists and 0
    ''' otherwise, so the result works as an existence check.
    ''' </summary>
    Public Function GetHistoricalIndexListingIdByDocumentProID(ByVal documentProListingId As Integer) As Integer
        Dim iDochicId As Integer
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            iDochicId = (From hie In Context.HistoricalIndexEntities Where hie.HistoricalIndexId = documentProListingId Select hie.HistoricalIndexId).SingleOrDefault()
        End Using
        Return iDochicId
    End Function

    ''' <summary>
    ''' Locates an image by relative path, file name and page number together. Returns its
    ''' HistoricalIndexId, or 0 when no image matches, and throws if the combination matches more
    ''' than one row.
    ''' </summary>
    Public Function GetHistoricalIndexIdForImage(ByVal relativePath As String, ByVal fileName As String, ByVal pageNumber As Integer) As Integer
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Dim historicalIndexId As Integer =
                (From ie In Context.HistoricalIndexImageEntities
                 Where ie.RelativePath = relativePath _
                     And ie.Filename = fileName _
                     And ie.PageNumber = pageNumber
                 Select imageHistoricalIndexId = ie.HistoricalIndexId).SingleOrDefault()
            Return historicalIndexId
        End Using
    End Function

    ''' <summary>
    ''' All four values must match; returns Nothing when absent.
    ''' </summary>
    Public Function GetImage(ByVal iDocDocumentId As Integer, relativePath As String, ByVal filename As String, ByVal pageNumber As Integer) As DocuProCommon.Entities.iDocCounty.ImageEntity
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Dim iDocImage As DocuProCommon.Entities.iDocCounty.ImageEntity =
                (From ie In Context.ImageEntities
                 Where ie.DocId = iDocDocumentId _
                     And ie.RelativePath = relativePath _
                     And ie.Filename = filename _
                     And ie.PageNumber = pageNumber
                 Select ie).SingleOrDefault()
            Return iDocImage
        End Using
    End Function

    ''' <summary>
    ''' Unlike GetImage, page number is not part of the match. The call therefore throws if the same
    ''' relative path and file name are stored for several pages under one listing.
    ''' </summary>
    Public Function GetHistoricalIndexImage(ByVal historicalIndexId As Integer, relativePath As String, ByVal filename As String) As DocuProCommon.Entities.iDocCounty.HistoricalIndexImageEntity
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Dim iDocImage As DocuProCommon.Entities.iDocCounty.HistoricalIndexImageEntity =
                (From ie In Context.HistoricalIndexImageEntities
                 Where ie.HistoricalIndexId = historicalIndexId _
                     And ie.RelativePath = relativePath _
                     And ie.Filename = filename
                 Select ie).SingleOrDefault()
            Return iDocImage
        End Using
    End Function

    ''' <summary>
    ''' Reads the option stored under last_document_alert. Returns Nothing when the row is missing,
    ''' the value is blank, or IsDate rejects it. Otherwise CType parses the text using the current
    ''' culture, so the stored value must be in a format that culture accepts.
    ''' </summary>
    Public Function GetLastAlertDate() As Date?
        Dim alertDate As Date? = Nothing
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Dim optionEntity As DocuProCommon.Entities.iDocCounty.OptionEntity =
                (From oe In Context.OptionEntities Where oe.OptionKey = "last_document_alert" Select oe).SingleOrDefault
            If optionEntity IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(optionEntity.OptionValue) AndAlso IsDate(optionEntity.OptionValue) Then
                alertDate = CType(optionEntity.OptionValue, Date)
            End If
        End Using
        Return alertDate
    End Function

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.IDocCounty_NeedTesting)>
    Public Sub InsertDocument(ByVal iDocDocument As DocuProCommon.Entities.iDocCounty.DocumentEntity)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            ' Stamps local time before saving, which makes the new document appear in
            ' GetDocumentsForDocumentAlerts for any earlier cutoff.
            iDocDocument.LastModifiedDate = Now()
            ' Add marks the whole object graph as Added, so child collections already hung on the
            ' document are inserted with it.
            Context.DocumentEntities.Add(iDocDocument)
            Context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.IDocCounty_NeedTesting)>
    Public Sub InsertHistoricalIndexListing(ByVal iDocHiListing As HistoricalIndexEntity)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            ' No timestamp or lookup happens here; the listing is saved exactly as given.
            Context.HistoricalIndexEntities.Add(iDocHiListing)
            Context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.IDocCounty_NeedTesting)>
    Public Sub InsertImage(ByVal iDocImage As DocuProCommon.Entities.iDocCounty.ImageEntity)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Context.ImageEntities.Add(iDocImage)
            Context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.IDocCounty_NeedTesting)>
    Public Sub InsertHistoricalIndexImage(ByVal historicalIndexImageEntity As DocuProCommon.Entities.iDocCounty.HistoricalIndexImageEntity)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Context.HistoricalIndexImageEntities.Add(historicalIndexImageEntity)
            Context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.LackOfResources)>
    Public Function RemoveDocumentAndRelatedRecords(ByVal iDocDocumentID As Integer) As String
        Dim errorMessage As String = String.Empty
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Using dbContextTransaction As Entity.DbContextTransaction = Context.Database.BeginTransaction()
                Try
                    ' Children are deleted first, with removeImages set to True, so no row that
                    ' refers to the document remains when the Documents row goes. The reverse
                    ' order would fail wherever the database enforces those references.
                    _RemoveDocumentChildren(Context, iDocDocumentID, True)
                    Context.Database.ExecuteSqlCommand("DELETE FROM Documents WHERE DocID = @DocId", New SqlClient.SqlParameter("@DocId", iDocDocumentID))
                    ' ExecuteSqlCommand has already run the deletes, and this context tracks no
                    ' entities, so SaveChanges writes nothing. Commit is what makes the deletes
                    ' permanent.
                    Context.SaveChanges()
                    dbContextTransaction.Commit()
                Catch x As Exception
                    errorMessage = x.ToString()
                    dbContextTransaction.Rollback()
                End Try
            End Using
        End Using
        Return errorMessage
    End Function

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.LackOfResources)>
    Public Sub RemoveImageRecord(ByVal imageId As Integer)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Context.Database.ExecuteSqlCommand("DELETE FROM Images WHERE ImageID = @ImageId", New SqlClient.SqlParameter("@ImageId", imageId))
            Context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.LackOfResources)>
    Public Sub RemoveHistoricalIndexImageRecord(ByVal historicalIndexImageId As Integer)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Context.Database.ExecuteSqlCommand("DELETE FROM HistoricalIndexImages WHERE HistoricalIndexImageID = @ImageId", New SqlClient.SqlParameter("@ImageId", historicalIndexImageId))
            Context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.Database)>
    Public Sub SetOption(ByVal optionKey As String, ByVal optionValue As String)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Dim tOption As DocuProCommon.Entities.iDocCounty.OptionEntity = (From oe In Context.OptionEntities Where oe.OptionKey = optionKey Select oe).SingleOrDefault()
            If tOption IsNot Nothing Then
                tOption.OptionValue = optionValue
                Context.OptionEntities.Attach(tOption)
                Context.Entry(tOption).State = EntityState.Modified
                Context.SaveChanges()
            End If
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.Database)>
    Public Function UpdateDocument(ByVal iDocDocument As DocumentEntity) As String
        Dim errorMessage As String = String.Empty
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Using dbContextTransaction As Entity.DbContextTransaction = Context.Database.BeginTransaction()
                Try
                    ' False keeps the Images rows. The incoming document's images are neither
                    ' deleted nor re-inserted by this method.
                    _RemoveDocumentChildren(Context, iDocDocument.DocumentId, False)
                    ' Children are marked Added before the document is attached. Attach leaves
                    ' entities that are already tracked in their current state, so these rows are
                    ' inserted rather than left Unchanged after their old versions were deleted.
                    _PrepareDocumentChildrenForInsert(Context, iDocDocument)
                    iDocDocument.LastModifiedDate = Now()
                    Context.DocumentEntities.Attach(iDocDocument)
                    ' Modified flags every scalar property of the document for update, so the
                    ' incoming object must carry complete values. Any property left at its default
                    ' overwrites the stored value.
                    Context.Entry(iDocDocument).State = EntityState.Modified
                    Context.SaveChanges()
                    dbContextTransaction.Commit()
                Catch x As Exception
                    ' A child collection that is Nothing makes a loop in
                    ' _PrepareDocumentChildrenForInsert throw. Control then lands here, and the
                    ' rollback undoes the child deletes already made.
                    errorMessage = String.Format("Error updating document {0}. Exception: {1}", iDocDocument.DocumentNumber, x.ToString())
                    dbContextTransaction.Rollback()
                End Try
            End Using
        End Using
        Return errorMessage
    End Function

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.Database)>
    Public Sub UpdateHistoricalListing(ByVal historicalIndexEntity As HistoricalIndexEntity)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Context.HistoricalIndexEntities.Attach(historicalIndexEntity)
            Context.Entry(historicalIndexEntity).State = EntityState.Modified
            Context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.Database)>
    Public Sub UpdateHistoricalIndexImage(ByVal historicalIndexImageEntity As HistoricalIndexImageEntity)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Context.HistoricalIndexImageEntities.Attach(historicalIndexImageEntity)
            Context.Entry(historicalIndexImageEntity).State = EntityState.Modified
            Context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.Database)>
    Public Sub UpdateImage(ByVal existingImage As DocuProCommon.Entities.iDocCounty.ImageEntity)
        Using Context As Data.iDocCountyDataContext = New Data.iDocCountyDataContext(_connectionString)
            Context.ImageEntities.Attach(existingImage)
            Context.Entry(existingImage).State = EntityState.Modified
            Context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.PrivateHelper)>
    Private Sub _PrepareDocumentChildrenForInsert(dbContext As Data.iDocCountyDataContext, ByVal iDocDocument As DocumentEntity)
        For Each nassor As AssessorNumberEntity In iDocDocument.AssessorNumbers
            nassor.DocumentId = iDocDocument.DocumentId
            dbContext.Entry(nassor).State = EntityState.Added
        Next

        For Each ncoll As CollateralEntity In iDocDocument.Collaterals
            ncoll.DocumentId = iDocDocument.DocumentId
            dbContext.Entry(ncoll).State = EntityState.Added
        Next

        For Each ncustom As CustomFieldEntity In iDocDocument.CustomFields
            ncustom.DocumentId = iDocDocument.DocumentId
            dbContext.Entry(ncustom).State = EntityState.Added
        Next

        For Each ndclass As DocumentClassEntity In iDocDocument.DocumentClasses
            ndclass.DocumentId = iDocDocument.DocumentId
            dbContext.Entry(ndclass).State = EntityState.Added
        Next

        For Each nlegal As LegalEntity In iDocDocument.Legals
            nlegal.DocumentId = iDocDocument.DocumentId
            dbContext.Entry(nlegal).State = EntityState.Added
        Next

        For Each nparty As PartyEntity In iDocDocument.Parties
            nparty.DocumentId = iDocDocument.DocumentId
            dbContext.Entry(nparty).State = EntityState.Added
        Next

        For Each nrelated As RelatedDocumentEntity In iDocDocument.RelatedDocuments
            nrelated.DocumentId = iDocDocument.DocumentId
            dbContext.Entry(nrelated).State = EntityState.Added
        Next
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.PrivateHelper)>
    Private Sub _RemoveDocumentChildren(dbContext As Data.iDocCountyDataContext, ByVal iDocDocumentID As Integer, ByVal removeImages As Boolean)
        dbContext.Database.ExecuteSqlCommand("DELETE FROM AssessorNumbers WHERE DocID = @DocId", New SqlClient.SqlParameter("@DocId", iDocDocumentID))
        dbContext.Database.ExecuteSqlCommand("DELETE FROM Collateral WHERE DocID = @DocId", New SqlClient.SqlParameter("@DocId", iDocDocumentID))
        dbContext.Database.ExecuteSqlCommand("DELETE FROM CustomFields WHERE DocID = @DocId", New SqlClient.SqlParameter("@DocId", iDocDocumentID))
        dbContext.Database.ExecuteSqlCommand("DELETE FROM DocClasses WHERE DocID = @DocId", New SqlClient.SqlParameter("@DocId", iDocDocumentID))
        If removeImages Then
            dbContext.Database.ExecuteSqlCommand("DELETE FROM Images WHERE DocID = @DocId", New SqlClient.SqlParameter("@DocId", iDocDocumentID))
        End If
        dbContext.Database.ExecuteSqlCommand("DELETE FROM Legals WHERE DocID = @DocId", New SqlClient.SqlParameter("@DocId", iDocDocumentID))
        dbContext.Database.ExecuteSqlCommand("DELETE FROM Parties WHERE DocID = @DocId", New SqlClient.SqlParameter("@DocId", iDocDocumentID))
        dbContext.Database.ExecuteSqlCommand("DELETE FROM RelatedDocs WHERE DocID = @DocId", New SqlClient.SqlParameter("@DocId", iDocDocumentID))
    End Sub
End Class
End Namespace
