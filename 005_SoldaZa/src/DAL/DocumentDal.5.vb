Imports DocuPro.Security
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.Core.DataContext
Imports MoreLinq
Imports System.Data.Entity
Imports SoldaZa.Data
Imports System.Transactions
Imports System.Data.Entity.Core.Objects

Namespace DAL

    Partial Public Class DocumentDal

#Region "Fields"
#End Region


#Region "Methods"

        Public Function GetDepartmentID(ByVal documentId As Integer) As Integer

            Using dataContext = New DocuProDataContext(_connectionString)

                ' SingleOrDefault throws if more than one row matches. It returns 0 when the
                ' document is missing or has no department.
                Dim departmentId = dataContext.DocumentEntities.
                    Where(Function(documentEntity) documentEntity.DocumentId = documentId AndAlso documentEntity.DepartmentId.HasValue).
                    Select(Function(documentEntity) documentEntity.DepartmentId.Value).
                    SingleOrDefault()

                Return departmentId

            End Using
        End Function

        Public Function GetDocument(ByVal docNumber As String, ByVal departmentId As Integer) As DocumentEntity

            Using dataContext = New DocuProDataContext(_connectionString)

                ' With no ordering, FirstOrDefault takes any one match if a number repeats within
                ' a department. It returns Nothing if there is none.
                Dim document = dataContext.DocumentEntities.Where(Function(document1) document1.DocumentNumber = docNumber And document1.DepartmentId = departmentId).FirstOrDefault

                Return document

            End Using

        End Function

        Public Function GetDocumentIDFromImageID(ByVal imageID As Integer) As Integer

            Using dataContext = New DocuProDataContext(_connectionString)

                ' Returns 0 when the image is missing or has no document.
                Dim documentID = dataContext.ImageEntities.
                    Where(Function(imageEntity) imageEntity.ImageId = imageID AndAlso imageEntity.DocumentId.HasValue).
                    Select(Function(imageEntity) imageEntity.DocumentId.Value).
                    SingleOrDefault()

                Return documentID

            End Using

        End Function

        ''' <summary>
        ''' Images with no type are skipped, so documents whose images all lack a type count as
        ''' having no images and give False. An empty id list also gives False. Example: private
        ''' types {1, 2} and image types {1, 3} leave {3} after Except, so the result is False.
        ''' </summary>
        Public Function DoDocumentsContainOnlyPrivateImages(ByVal documentIds As List(Of Integer)) As Boolean

            Dim docImageTypeIds As List(Of Integer)
            Dim privateImageTypes As List(Of Integer)

            'get the private image types
            privateImageTypes = Me.GetPrivateImageTypeIds()

            'figure out if any are non-private
            Using dataContext = New DocuProDataContext(_connectionString)

                'get image types for the document ids
                docImageTypeIds = dataContext.ImageEntities.
                    Where(Function(imageEntity) documentIds.Contains(imageEntity.DocumentId) AndAlso imageEntity.ImageTypeId.HasValue).
                    Select(Function(imageEntity) imageEntity.ImageTypeId.Value).ToList()

            End Using

            'if we have NO image types at all, there
            'are no images and therefore they are NOT
            'all private (because there are none at all)
            If Not docImageTypeIds.Any() Then
                Return False
            End If

            'Except returns whatever is in first enumerable not in the second,
            'so if there is anything returned by this, then we're non-private,
            'because we found at least one image type that is not private
            Return Not docImageTypeIds.Except(privateImageTypes).Any()

        End Function

        ''' <summary>
        ''' An empty id list, or images with no type, give False.
        ''' </summary>
        Public Function DoDocumentsContainAnyPrivateImages(ByVal documentIds As List(Of Integer)) As Boolean

            Dim docImageTypeIds As List(Of Integer) = Nothing
            Dim privateImageTypes As List(Of Integer)

            'get the private image types
            privateImageTypes = Me.GetPrivateImageTypeIds()

            'figure out if any are private
            Using dataContext = New DocuProDataContext(_connectionString)

                'get image types for the document ids
                docImageTypeIds = dataContext.ImageEntities.
                    Where(Function(imageEntity) documentIds.Contains(imageEntity.DocumentId) AndAlso imageEntity.ImageTypeId.HasValue).
                    Select(Function(imageEntity) imageEntity.ImageTypeId.Value).ToList()

            End Using

            'we are private if there is at least one image type that
            'is a private image type
            Return docImageTypeIds.Any(Function(imgImageTypeId) privateImageTypes.Contains(imgImageTypeId))

        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ReturnsListWithOnlyStringOrPrimitiveTypes)>
        Public Function GetDocumentIdsWithNumbers(ByVal criteria As DocumentSearchCriteria(Of MinimalDocumentSearchResult)) As List(Of DocumentIDWithNumber)

            Using dataContext = New DocuProDataContext(_connectionString)

                ' The join through DocumentInstruments drops documents with no instruments. A
                ' document with several instruments gives one row per instrument, so the same id
                ' can appear more than once in the result.
                Dim query = From documentEntity In dataContext.DocumentEntities
                    From documentInstrumentEntity In documentEntity.DocumentInstruments
                    Order By documentEntity.DocumentId
                    Select New MinimalDocumentSearchResult With {
                                                                .DepartmentId = documentEntity.DepartmentId.Value,
                                                                .DocumentId = documentEntity.DocumentId,
                                                                .DocumentNumber = documentEntity.DocumentNumber,
                                                                .RecordedDate = documentEntity.DateRecorded,
                                                                .InstrumentGroupIds = (From instrumentGroup In documentInstrumentEntity.InstrumentEntity.InstrumentGroups Select instrumentGroup.InstrumentGroupId).ToList
                                                                }


                'finish query and return
                If criteria.HasCriteria() Then query = query.Where(criteria.ToExpression())
                ' The criteria filter runs on the full search result before this projection, so it
                ' can still test department, recorded date and instrument groups.
                Return query.Select(Function(result) New DocumentIDWithNumber() With {.DocumentID = result.DocumentId _
                                                                                          , .DocumentNumber = result.DocumentNumber}).ToList()


            End Using

        End Function

#End Region

    End Class

End Namespace
