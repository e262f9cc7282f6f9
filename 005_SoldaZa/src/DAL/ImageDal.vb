Imports System.Data.Entity
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.Data

Namespace DAL
''' <summary>
''' Each method opens and disposes its own data context, so entities returned by one call are not
''' tracked by any later call.
''' </summary>
Public Class ImageDal

#Region "Declarations"

    ''' <summary>
    ''' Instance of connection string of this Data Access Layer
    ''' </summary>
    Private ReadOnly _connectionString As String

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ExcludeAll)>
    Public Sub New()
        ' Set connection string
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    ''' <summary>
    ''' Parameterized constructor allowing setting the connection string to be used by this instance of the DAL
    ''' </summary>
    ''' <param name="connectionString">String which represents the connection string to be used which should come
    ''' Directly from an App.config that is in the Unit Test project</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ExcludeAll)>
    Public Sub New(ByVal connectionString As String)
        ' Set connection string
        _connectionString = connectionString
    End Sub

#End Region

#Region "Public Methods"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseOperation)>
    Public Sub AddImageEntity(currentImage As ImageEntity)
        ' Create a new data context
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Add object
            dataContext.ImageEntities.Add(currentImage)
            ' Attempt to save changes to the database
            dataContext.SaveChanges()
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseOperation)>
    Public Function GetImageEntity(imageID As Integer) As ImageEntity
        Dim imageEntityToReturn As ImageEntity

        ' Create a new data context
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' The result is Nothing when no image has this id.
            imageEntityToReturn = (From ie In dataContext.ImageEntities
                                   Where ie.ImageId = imageID
                                   Select ie).SingleOrDefault()
        End Using

        Return imageEntityToReturn
    End Function

    ''' <summary>
    ''' Adds an ImageEntity object to the database and raises the page count of its document if needed
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NoData)>
    Public Function AddImageEntityAndIncrementDocumentPages(imageEntity As ImageEntity) As Boolean
        ' True only when Pages was raised. False when no document matches, when Pages was already
        ' high enough, or when an exception caused a rollback.
        Dim toReturn As Boolean

        ' Create data context
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            ' The image insert and the page count update share one transaction, so a failure in
            ' either leaves neither in the database.
            Using dbContextTransaction As DbContextTransaction = dataContext.Database.BeginTransaction()

                Try

                    ' Add image entity
                    dataContext.ImageEntities.Add(imageEntity)
                    ' Save to the database
                    dataContext.SaveChanges()

                    ' Query for the number of pages that belong to the document
                    Dim numberOfPages = (From ie In dataContext.ImageEntities
                                         Where ie.DocumentId = imageEntity.DocumentId
                                         Select ie.ImageId).Count()

                    ' Get the DocumentEntity
                    Dim documentToUpdate As DocumentEntity = (From de In dataContext.DocumentEntities
                                                              Where de.DocumentId = imageEntity.DocumentId
                                                              Select de).SingleOrDefault()

                    ' Update the page column if necessary
                    If documentToUpdate IsNot Nothing Then

                        ' The count already includes the image saved above. Pages is only ever
                        ' raised, never lowered. For example, Pages 3 with 4 images becomes 4 and
                        ' the method returns True, while Pages 5 with 4 images stays 5 and it
                        ' returns False.
                        If documentToUpdate.Pages < numberOfPages Then
                            ' Update page count
                            documentToUpdate.Pages = numberOfPages
                            toReturn = True
                        End If

                        ' Save again
                        dataContext.SaveChanges()

                    End If

                    ' Save again
                    dataContext.SaveChanges()

                    ' Attempt to commit the transaction
                    dbContextTransaction.Commit()
                Catch ex As Exception
                    ' The image insert is undone and the exception goes on to the caller.
                    dbContextTransaction.Rollback()
                    Throw
                End Try

            End Using

        End Using

        Return toReturn

    End Function
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseQuery)>
    Public Function GetImageEntitiesForDocument(documentId As Integer) As List(Of ImageEntity)
        ' Create a new data context
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Perform query
            Return (From imageEntity In dataContext.ImageEntities
                    Where imageEntity.DocumentId = documentId).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Query the database and return the images of a Document
    ''' </summary>
    Public Function GetImagesByDocumentId(documentId As Integer) As List(Of ImageInfo)
        Dim foundImageInfos As List(Of ImageInfo)

        ' Create a new data context
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Perform query
            foundImageInfos = (From imageEntity In dataContext.ImageEntities
                               Where imageEntity.DocumentId = documentId
                               Select New ImageInfo() With {
                                .Filename = imageEntity.Filename,
                                .ImageId = imageEntity.ImageId,
                                .PageNumber = imageEntity.PageNumber,
                                .RelativePath = imageEntity.RelativePath}).ToList()

        End Using

        Return foundImageInfos
    End Function

    ''' <summary>
    ''' An empty list runs no query and returns an empty list. An id listed in two different batches
    ''' has its images returned once per batch. documentIds must not be Nothing.
    ''' </summary>
    Public Function GetImagesForDocuments(documentIds As List(Of Integer)) As List(Of ImageInfo)
        Dim toReturn As New List(Of ImageInfo)

        ' Create a new data context
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            ' Max limit for set of DocumentIds to pass to the in clause
            Const maxSize As Integer = 1000

            ' The ids are copied here so that removing each batch never changes the caller's list.
            Dim objList = New List(Of Integer)()

            ' Get count of objects
            Dim total As Integer = documentIds.Count

            ' Set a count variable for iterating
            Dim cnt As Integer = 0

            ' Add all of the objects to the newly created new list for processing
            objList.AddRange(documentIds)

            ' Loop while count is less than total
            While cnt < total

                ' Take [maxSize] number of objects off and begin another run
                Dim currentBatch As List(Of Integer) = objList.Take(maxSize).ToList()

                ' Increment 
                cnt += currentBatch.Count

                ' Remove that first [maxSize] number of objects
                objList.RemoveRange(0, currentBatch.Count)

                Dim foundImageInfos As List(Of ImageInfo) = (From imageEntity In dataContext.ImageEntities
                                                             Where currentBatch.Contains(imageEntity.DocumentId)
                                                             Select New ImageInfo() With {
                                                                      .DocumentId = If(imageEntity.DocumentId.HasValue, imageEntity.DocumentId.Value, 0),
                                                                      .Filename = imageEntity.Filename,
                                                                      .ImageId = imageEntity.ImageId,
                                                                      .PageNumber = imageEntity.PageNumber,
                                                                      .RelativePath = imageEntity.RelativePath}).ToList()
                ' Add to list entries
                toReturn.AddRange(foundImageInfos)
            End While

        End Using

        Return toReturn
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseQuery)>
    Public Function GetImageTypeEntities() As List(Of ImageTypeEntity)
        Dim imageTypeEntities As List(Of ImageTypeEntity)

        ' Create new data context
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Perform query
            Dim tempImageTypeEntities = From ite In dataContext.ImageTypeEntities
                                        Order By ite.ImageTypeId
                                        Select ite

            ' Push query to memory
            imageTypeEntities = tempImageTypeEntities.ToList()

        End Using

        Return imageTypeEntities
    End Function

    Public Function GetPrintImageInfosForDocument(documentId As Integer) As List(Of PrintImageInfo)
        Dim printImageInfos As New List(Of PrintImageInfo)()

        ' These ids are compared with ImageTypeId to set IsExtra and IsPrivate.
        Dim extraTypeId As Integer = 3
        Dim privateTypeId As Integer = 2

        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Rows are sorted by page number. An image with no ImageTypeId is neither extra nor
            ' private, and a missing PageNumber becomes 0.
            Dim tempResults = From imageEntity In dataContext.ImageEntities
                                      Where imageEntity.DocumentId = documentId
                                      Order By imageEntity.PageNumber
                                      Select New PrintImageInfo() With {
                                        .DocumentId = If(imageEntity.DocumentId.HasValue, imageEntity.DocumentId.Value, 0),
                                        .ImagePath = imageEntity.RelativePath,
                                        .IsExtra = imageEntity.ImageTypeId.HasValue AndAlso imageEntity.ImageTypeId.Value = extraTypeId,
                                        .IsPrivate = imageEntity.ImageTypeId.HasValue AndAlso imageEntity.ImageTypeId.Value = privateTypeId,
                                        .PageNumber = If(imageEntity.PageNumber.HasValue, imageEntity.PageNumber.Value, 0),
                                        .FileName = imageEntity.Filename
                                      }
            printImageInfos = tempResults.ToList()
        End Using

        Return printImageInfos
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseOperation)>
    Public Sub UpdateImage(currentImage As ImageEntity)
        ' Create a new data context
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Attach object to existing
            dataContext.ImageEntities.Attach(currentImage)
            ' Set state to modified
            dataContext.Entry(currentImage).State = EntityState.Modified

            ' Attempt to save changes to the database
            dataContext.SaveChanges()

        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseOperation)>
    Public Sub UpdateImageFileAndPath(imageId As Integer, relativePath As String, fileName As String)
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Perform query
            Dim imageEntity As ImageEntity = (From ie In dataContext.ImageEntities
                                              Where ie.ImageId = imageId).SingleOrDefault()

            ' An unknown imageId changes nothing and raises no error.
            If imageEntity IsNot Nothing Then

                ' Set file
                imageEntity.RelativePath = relativePath
                ' Set file name
                imageEntity.Filename = fileName

                ' Attempt to save changes to the database
                dataContext.SaveChanges()

            End If

        End Using
    End Sub

    ''' <summary>
    ''' Given a document id and page number, update the last modified date to the current time
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseOperation)>
    Public Sub UpdateLastModifiedDateToNow(documentId As Integer, pageNumber As Integer)
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Perform query
            Dim imageEntity As ImageEntity = (From ie In dataContext.ImageEntities
                                              Where ie.DocumentId = documentId And ie.PageNumber = pageNumber
                                              Select ie).SingleOrDefault()

            If imageEntity IsNot Nothing Then

                ' Update date
                imageEntity.LastModified = Now

                ' Attempt to save changes to the database
                dataContext.SaveChanges()

            End If

        End Using
    End Sub

    ''' <summary>
    ''' The images stored under this relative path, by document and page, for correcting the path
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseQuery)>
    Public Function GetImagesByPath(path As String) As List(Of PathCorrectionImage)
        ' Create a new data context
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Perform query
            Return (From imageEntity In dataContext.ImageEntities
                    Where imageEntity.RelativePath = path
                    Order By imageEntity.DocumentId, imageEntity.PageNumber
                    Select New PathCorrectionImage() With {
                        .ImageId = imageEntity.ImageId,
                        .DocumentId = imageEntity.DocumentId,
                        .PageNumber = imageEntity.PageNumber,
                        .RelativePath = imageEntity.RelativePath,
                        .Filename = imageEntity.Filename}).ToList()
        End Using
    End Function

#End Region

End Class
End Namespace
