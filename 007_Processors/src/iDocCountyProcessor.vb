' Fronts the county document data layer, adding fallback lookups and image cleanup on top of plain
' pass-through calls. The layer is created lazily on first use, from the constructor's connection
' string or, when that is blank, through its parameterless constructor. Documents and their Ids
' are looked up first by documentProDocumentId and, when that finds nothing, by document number
' and department name. Updating a document also reconciles the stored images against a supplied
' list, removing both the record and the file of each image that is no longer listed.
Imports System.IO
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports SoldaZa.DAL
Imports DocuProCommon.Events
Imports DocuProCommon.Entities.iDocCounty
Imports DocuProCommon.iDocSync
Imports System.ServiceModel

''' <summary>
''' A processor for the iDocCounty processes
''' </summary>
Public Class iDocCountyProcessor

#Region "Properties"

    ''' <summary>
    ''' Lazy, so no data layer exists until a method first reads Value.
    ''' </summary>
    Private iDocCountyDal As Lazy(Of iDocCountyDal)
    Private ReadOnly _connectionString As String

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Loads dependencies using config driven connection strings.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Public Sub New()
        _InitializeDals()
    End Sub

    ''' <summary>
    ''' Loads dependencies using the specified connection strings.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
        _InitializeDals()
    End Sub

#End Region

#Region "Helpers"

#Region "Initiatlization"

    ''' <summary>
    ''' Loads the data access dependencies
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Private Sub _InitializeDals()
        iDocCountyDal = New Lazy(Of iDocCountyDal)(Function() _LoadiDocCountyDal())
    End Sub

    ''' <summary>
    ''' Loads the iDocCounty Data Access Layer
    ''' </summary>
    ''' <returns></returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Private Function _LoadiDocCountyDal() As iDocCountyDal

        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New iDocCountyDal()
        Else
            Return New iDocCountyDal(_connectionString)
        End If

    End Function

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' The second lookup runs only when the first returns Nothing, and the result can still be
    ''' Nothing when neither matches.
    ''' </summary>
    Public Function GetDocument(documentProDocumentId As Integer, documentNumber As String, departmentName As String) As DocumentEntity
        Dim iDocDocument = iDocCountyDal.Value.GetDocumentByDocumentProID(documentProDocumentId)

        If iDocDocument Is Nothing Then
            iDocDocument = iDocCountyDal.Value.GetDocument(documentNumber, departmentName)
        End If

        Return iDocDocument
    End Function

    ''' <summary>
    ''' The parameter order differs from GetDocument because the documentProDocumentId comes last
    ''' here, so positional callers must not swap them.
    ''' </summary>
    Public Function GetDocumentId(documentNumber As String, departmentName As String, documentProDocumentId As Integer) As Integer
        Dim iDocDocumentId = iDocCountyDal.Value.GetDocumentIdByDocumentProID(documentProDocumentId)

        ' An Id of 0 means not found, and 0 is returned when both lookups miss.
        If iDocDocumentId = 0 Then
            iDocDocumentId = iDocCountyDal.Value.GetDocumentId(documentNumber, departmentName)
        End If

        Return iDocDocumentId
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function GetDocumentImages(iDocDocumentID As Integer) As List(Of ImageEntity)
        Return iDocCountyDal.Value.GetDocumentImages(iDocDocumentID)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function GetImage(iDocDocumentId As Integer, relativePath As String, filename As String, pageNumber As Integer) As ImageEntity
        Return iDocCountyDal.Value.GetImage(iDocDocumentId, relativePath, filename, pageNumber)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Sub InsertDocument(iDocDocument As DocumentEntity)
        iDocCountyDal.Value.InsertDocument(iDocDocument)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Sub InsertImage(iDocImage As ImageEntity)
        iDocCountyDal.Value.InsertImage(iDocImage)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function RemoveDocumentAndRelatedRecords(iDocDocumentID As Integer) As String
        Return iDocCountyDal.Value.RemoveDocumentAndRelatedRecords(iDocDocumentID)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Sub RemoveImageRecord(imageId As Integer)
        iDocCountyDal.Value.RemoveImageRecord(imageId)
    End Sub

    ''' <summary>
    ''' Saves the document, then removes every stored image that has no entry in images with the
    ''' same filename and page. Each removed image loses both its record and its file. Returns an
    ''' empty string when the update and every file delete succeed, otherwise the update's or a delete's error message.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function UpdateDocument(iDocDocument As DocumentEntity, images As List(Of DocumentImage), countyImagePath As String) As String
        Dim errorMessage As String = String.Empty
        errorMessage = iDocCountyDal.Value.UpdateDocument(iDocDocument)

        ' Stored images are re-read after the update and each is matched against the supplied list
        ' by Filename, using case-sensitive Equals, and by page. Example: stored a.tif pages 1 and
        ' 2 with only a.tif page 1 supplied removes page 2.
        Dim existingImages As List(Of ImageEntity) = iDocCountyDal.Value.GetDocumentImages(iDocDocument.DocumentId)
        For Each existingImage In existingImages
            ' SingleOrDefault throws if two supplied images share a filename and page, and
            ' PageNumber.Value throws when a stored image has no page number.
            Dim image As DocumentImage = images.SingleOrDefault(Function(im) im.Filename.Equals(existingImage.Filename) AndAlso CInt(im.Page) = existingImage.PageNumber.Value)
            If image Is Nothing Then
                ' The record goes before the file, so a failed delete leaves the file on disk with
                ' no record and is reported only through the message.
                iDocCountyDal.Value.RemoveImageRecord(existingImage.ImageId)
                Dim filePath = Path.Combine(countyImagePath, existingImage.RelativePath, existingImage.Filename)
                ' A file that is already missing is skipped without affecting the returned
                ' message.
                If File.Exists(filePath) Then
                    Try
                        File.Delete(filePath)
                    Catch ex As Exception
                        ' Each failure overwrites errorMessage and the loop carries on, so only
                        ' the last failure's text is returned and it replaces any message from the
                        ' update.
                        errorMessage = String.Format("Unable to remove file {0} from file system. Error message: {1}", filePath, ex.ToString)
                    End Try
                End If
            End If
        Next
        Return errorMessage
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Sub UpdateImage(existingImage As ImageEntity)
        iDocCountyDal.Value.UpdateImage(existingImage)
    End Sub

#End Region

End Class
