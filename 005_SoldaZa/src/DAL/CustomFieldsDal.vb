Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.Entities
Imports MoreLinq

Namespace DAL
''' <summary>
''' Every method opens and disposes its own context, so the only state kept between calls is the
''' connection string.
''' </summary>
Public Class CustomFieldsDal

    Private Readonly _connectionString As String

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.MySettings)>
    Public Sub New()
        ' This constructor takes the connection string from application settings. The other one
        ' accepts it directly.
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.MySettings)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub
#Region "Create"

    ''' <summary>
    ''' Create a new custom field entry in the database.
    ''' </summary>
    ''' <param name="customField">The POCO representation of a custom field</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntitySave)>
    Public Sub AddCustomField(ByVal customField As CustomField)

        ' A new context per call means each save is its own unit of work, and the passed object is
        ' not tracked afterward.
        Using context = New Data.DocuProDataContext(_connectionString)
            Dim customFieldEntity = New CustomFieldEntity()

            customFieldEntity.FieldGroupId = customField.FieldGroupId
            customFieldEntity.FieldName = customField.FieldName
            customFieldEntity.FieldType = customField.FieldType
            customFieldEntity.ListValues = customField.ListValues
            customFieldEntity.MaxLength = customField.MaxLength
            customFieldEntity.SortOrder = customField.SortOrder

            context.CustomFieldEntities.Add(customFieldEntity)
            context.SaveChanges()

            ' After SaveChanges the entity holds its new key, which is copied back so the caller's
            ' object carries the id of the stored row.
            customField.CustomFieldId = customFieldEntity.FieldId
        End Using

    End Sub

    ''' <summary>
    ''' Create a new custom field group entry in the database.
    ''' </summary>
    ''' <param name="fieldGroup">The POCO representation of a custom field group</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntitySave)>
    Public Sub AddCustomFieldGroup(ByVal fieldGroup As CustomFieldGroup)

        Using context = New Data.DocuProDataContext(_connectionString)
            Dim fieldGroupEntity = New CustomFieldGroupEntity()

            fieldGroupEntity.GroupName = fieldGroup.GroupName
            fieldGroupEntity.TabName = fieldGroup.TabName

            context.CustomFieldGroupEntities.Add(fieldGroupEntity)
            context.SaveChanges()

            ' The new group key is copied back onto the caller's object in the same way.
            fieldGroup.FieldGroupId = fieldGroupEntity.FieldGroupID
        End Using

    End Sub

#End Region

#Region "Read"

    ''' <summary>
    ''' Get a list of all the Custom Field Ids associated with a specific custom field group
    ''' </summary>
    ''' <param name="fieldGroupId">The Id of the field group to get the custom field Ids for</param>
    ''' <returns>A list of Custom Field Ids</returns>
    Public Function GetCustomFieldIDsAssciatedToCustomFieldGroup(ByVal fieldGroupId As Integer) As List(Of Integer)

        Using context = New Data.DocuProDataContext(_connectionString)
            ' The ids are ordered by FieldName, not by SortOrder.
            Return (From customFieldEntity In context.CustomFieldEntities
                    Where customFieldEntity.FieldGroupId = fieldGroupId
                    Order By customFieldEntity.FieldName
                    Select customFieldEntity.FieldId).ToList()
        End Using

    End Function

    ''' <summary>
    ''' Get the custom field group entity that is associated to the instrument specified by the provided instrument Id
    ''' </summary>
    ''' <param name="instrumentId">The Id of the instrument to get the custom field group for</param>
    ''' <returns>The relevant custom field group entity</returns>
    Public Function GetCustomFieldGroupEntityForInstrument(ByVal instrumentId As Integer) As CustomFieldGroupEntity

        Using context = New Data.DocuProDataContext(_connectionString)
            ' This returns Nothing when the instrument does not exist or has no group.
            ' SingleOrDefault throws if the join yields more than one row.
            Return (From fieldGroupEntity In context.CustomFieldGroupEntities
                    Join instrumentEntity In context.InstrumentEntities
                    On fieldGroupEntity.FieldGroupID Equals instrumentEntity.FieldGroupId
                    Where instrumentEntity.InstrumentId = instrumentId
                    Select fieldGroupEntity).SingleOrDefault()
        End Using

    End Function

    ''' <summary>
    ''' Get the custom field information associated with documents
    ''' </summary>
    ''' <param name="documentIds">The Id's of the documents to get the custom fields information for</param>
    ''' <returns>A list of CustomFieldResults containing the custom field information for the supplied document Id's</returns>
    Public Function GetCustomFieldInformationByDocumentId(ByVal documentIds As List(Of Integer)) As List(Of CustomFieldResult)

        ' To avoid issues with the NOT-IN sql statement generated by EF, the document id's are processed here in batches of 1000
        Dim totalIds = documentIds.Count()
        Dim processedCountIds As Integer = 0
        ' The ids are copied because RemoveRange empties this list, and the caller's list must
        ' stay unchanged. Duplicate ids are kept and count toward totalIds.
        Dim keptDocumentIds = New List(Of Integer)()
        Dim results = New List(Of CustomFieldResult)()

        ' Copy all the document Ids to the list to be processed
        keptDocumentIds.AddRange(documentIds)

        Using context = New Data.DocuProDataContext(_connectionString)
            ' Each pass takes the first 1000 remaining ids, queries them, then removes them from
            ' the front of the copy. For example, 2500 ids run as batches of 1000, 1000 and 500,
            ' which is three queries. An empty list skips the loop and returns an empty list.
            While processedCountIds < totalIds
                Dim documentIdsToProcess = keptDocumentIds.Take(1000).ToList()
                ' Rows are ordered by DocumentId only within each batch, so across batches the
                ' results follow the order of the incoming ids. Values that are empty or only
                ' whitespace are left out.
                results.AddRange((From customFieldValueEntity In context.CustomFieldValueEntities
                                  Join customFieldEntity In context.CustomFieldEntities
                                  On customFieldValueEntity.FieldId Equals customFieldEntity.FieldId
                                  Where documentIdsToProcess.Contains(customFieldValueEntity.DocumentId) And Not customFieldValueEntity.FieldValue.Trim() = String.Empty
                                  Order By customFieldValueEntity.DocumentId
                                  Select New CustomFieldResult With {
                                      .DocumentId = customFieldValueEntity.DocumentId,
                                      .FieldName = customFieldEntity.FieldName,
                                      .FieldValue = customFieldValueEntity.FieldValue
                                  }).ToList())
                ' Advance by the actual batch size rather than 1000, so the last, smaller batch
                ' still brings the count up to totalIds and the loop ends.
                processedCountIds += documentIdsToProcess.Count()
                ' This must remove exactly the ids just queried, or the next Take would repeat
                ' them or skip some.
                keptDocumentIds.RemoveRange(0, documentIdsToProcess.Count())
            End While
        End Using

        Return results
    End Function

    ''' <summary>
    ''' Get a list of all the custom field groups
    ''' </summary>
    ''' <returns>A list of the custom field groups</returns>
    Public Function GetCustomFieldsGroupList() As List(Of CustomFieldGroup)

        Using context = New Data.DocuProDataContext(_connectionString)
            ' The groups are loaded into a list before the loop, so each group then runs two more
            ' queries on the same open context.
            Dim fieldGroups = (From customFieldGroupEntity In context.CustomFieldGroupEntities
                              Order By customFieldGroupEntity.GroupName
                              Select New CustomFieldGroup() With {
                                  .FieldGroupId = customFieldGroupEntity.FieldGroupID,
                                  .GroupName = customFieldGroupEntity.GroupName,
                                  .TabName = customFieldGroupEntity.TabName
                              }).ToList()

            For Each fieldGroup In fieldGroups
                ' DistinctBy is the MoreLINQ IEnumerable extension, so this query runs first and
                ' duplicates by InstrumentId are then dropped in memory, keeping the first.
                fieldGroup.AssociatedInstruments = (From instrumentEntity In context.InstrumentEntities
                                                    Where instrumentEntity.FieldGroupId = fieldGroup.FieldGroupId
                                                    Select New InstrumentLite() With
                                                    {
                                                      .InstrumentId = instrumentEntity.InstrumentId,
                                                      .InstrumentName = instrumentEntity.Name
                                                    }).DistinctBy(Function(item) item.InstrumentId).ToList()

                ' Fields come back in no set order; SortOrder is copied but not applied.
                fieldGroup.Fields = (From fieldEntity In context.CustomFieldEntities
                                     Where fieldEntity.FieldGroupId = fieldGroup.FieldGroupId
                                     Select New CustomField() With
                                    {
                                      .CustomFieldId = fieldEntity.FieldId,
                                      .FieldGroupId = fieldEntity.FieldGroupId,
                                      .FieldName = fieldEntity.FieldName,
                                      .FieldType = fieldEntity.FieldType,
                                      .MaxLength = fieldEntity.MaxLength,
                                      .SortOrder = fieldEntity.SortOrder,
                                      .ListValues = fieldEntity.ListValues
                                    }).ToList()
            Next

            Return fieldGroups
        End Using
    End Function
#End Region

#Region "Update"

    ''' <summary>
    ''' Update an existing custom field entry in the database.
    ''' </summary>
    ''' <param name="customField">The POCO representation of the updated custom field</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SavedChanges)>
    Public Sub UpdateCustomField(ByVal customField As CustomField)

        Using context = New Data.DocuProDataContext(_connectionString)
            Dim customFieldEntity = (From entity In context.CustomFieldEntities
                                     Where entity.FieldId = customField.CustomFieldId
                                     Select entity).SingleOrDefault()

            If customFieldEntity IsNot Nothing Then
                ' FieldGroupId is not copied, so an update never moves a field to another group.
                ' An unknown id changes nothing and raises no error.
                customFieldEntity.FieldName = customField.FieldName
                customFieldEntity.FieldType = customField.FieldType
                customFieldEntity.ListValues = customField.ListValues
                customFieldEntity.MaxLength = customField.MaxLength
                customFieldEntity.SortOrder = customField.SortOrder

                context.SaveChanges()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Update an existing custom field group entry in the database.
    ''' </summary>
    ''' <param name="fieldGroup">The POCO representation of the updated custom field group</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SavedChanges)>
    Public Sub UpdateCustomFieldGroup(ByVal fieldGroup As CustomFieldGroup)

        Using context = New Data.DocuProDataContext(_connectionString)
            Dim fieldGroupEntity = (From entity In context.CustomFieldGroupEntities
                                    Where entity.FieldGroupID = fieldGroup.FieldGroupId
                                    Select entity).SingleOrDefault()

            If fieldGroupEntity IsNot Nothing Then
                ' An unknown group id changes nothing and raises no error.
                fieldGroupEntity.GroupName = fieldGroup.GroupName
                fieldGroupEntity.TabName = fieldGroup.TabName

                context.SaveChanges()
            End If
        End Using

    End Sub

#End Region

#Region "Delete"

    ''' <summary>
    ''' Delete an existing custom field from the database.
    ''' </summary>
    ''' <param name="fieldId">The ID of the custom field to delete</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Delete)>
    Public Sub DeleteCustomField(ByVal fieldId As Integer)

        Using context = New Data.DocuProDataContext(_connectionString)
            Dim customFieldEntity = (From entity In context.CustomFieldEntities
                                     Where entity.FieldId = fieldId
                                     Select entity).SingleOrDefault()

            If customFieldEntity IsNot Nothing Then
                context.CustomFieldEntities.Remove(customFieldEntity)

                context.SaveChanges()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Delete all the custom fields for a specified field group.
    ''' </summary>
    ''' <param name="fieldGroupId">The ID of the field group whose custom fields should be deleted</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Delete)>
    Public Sub DeleteCustomFieldsForGroup(ByVal fieldGroupId As Integer)

        Using context = New Data.DocuProDataContext(_connectionString)
            Dim customFieldEntities = (From entity In context.CustomFieldEntities
                                     Where entity.FieldGroupId = fieldGroupId
                                     Select entity).ToList()

            ' SaveChanges is skipped when the group has no fields.
            If customFieldEntities IsNot Nothing AndAlso customFieldEntities.Any() Then
                context.CustomFieldEntities.RemoveRange(customFieldEntities)

                context.SaveChanges()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Delete an existing custom field group from the database.
    ''' </summary>
    ''' <param name="fieldGroupId">The ID of the custom field group to delete</param>
    ''' <remarks>This code excluded from coverage as it is very similar to the test case for the user field delete, which works correctly</remarks>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Delete)>
    Public Sub DeleteCustomFieldGroup(ByVal fieldGroupId As Integer)

        Using context = New Data.DocuProDataContext(_connectionString)
            Dim fieldGroupEntity = (From entity In context.CustomFieldGroupEntities
                                    Where entity.FieldGroupID = fieldGroupId
                                    Select entity).SingleOrDefault()

            If fieldGroupEntity IsNot Nothing Then
                ' Only the group row is removed through the context. Its fields are removed
                ' separately by DeleteCustomFieldsForGroup.
                context.CustomFieldGroupEntities.Remove(fieldGroupEntity)

                context.SaveChanges()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Get a boolean value indicating if the field is used in any documents
    ''' </summary>
    ''' <param name="customFieldId">The Id of the custom field to check the use of</param>
    ''' <returns>A boolean value indicating if the field is used on any document</returns>
    Public Function IsFieldUsedOnDocument(ByVal customFieldId As Integer) As Boolean

        Using context = New Data.DocuProDataContext(_connectionString)
            ' Any value row counts, including blank ones, even though
            ' GetCustomFieldInformationByDocumentId ignores blank values.
            Return (From cfve In context.CustomFieldValueEntities
                    Where cfve.FieldId = customFieldId
                    Select cfve.DocumentId).Any()
        End Using

    End Function
#End Region

#Region "Validation"

    ''' <summary>
    ''' Check if the desired custom field group name is already used by a different custom field group
    ''' </summary>
    ''' <param name="nameToCheck">The name to check for</param>
    ''' <param name="fieldGroupIdToIgnore">The custom field group Id to ignore in the check for the custom field group name</param>
    ''' <returns>A value indicating if the custom field group name is already used by a different custom field group</returns>
    Public Function IsGroupNameUsed(ByVal nameToCheck As String, ByVal fieldGroupIdToIgnore As Integer) As Boolean
        Using context = New Data.DocuProDataContext(_connectionString)
            ' The comparison runs in the database, so case and trailing-space handling follow its
            ' collation. Pass an id that matches no group, such as one for a group not yet saved,
            ' to check against every group.
            Return (From customFieldGroupEntity In context.CustomFieldGroupEntities
                    Where customFieldGroupEntity.GroupName = nameToCheck _
                    And customFieldGroupEntity.FieldGroupID <> fieldGroupIdToIgnore
                    Select customFieldGroupEntity.GroupName).ToList().Count() > 0
        End Using
    End Function

    ''' <summary>
    ''' Check if the desired tab name is already used in a different custom field group
    ''' </summary>
    ''' <param name="tabName">The desired tab name to check for</param>
    ''' <param name="idToIgnore">The custom field group Id to exclude it's tab name from the check</param>
    ''' <returns>A value indicating if the desired tab name is already being used in a different custom field group</returns>
    Public Function IsTabNameUsed(ByVal tabName As String, ByVal idToIgnore As Integer) As Boolean
        Using context = New Data.DocuProDataContext(_connectionString)
            ' Only the count of matches matters here; the selected GroupName is never read. The
            ' same rules apply as for IsGroupNameUsed.
            Return (From customFieldGroupEntity In context.CustomFieldGroupEntities
                    Where customFieldGroupEntity.TabName = tabName _
                    And customFieldGroupEntity.FieldGroupID <> idToIgnore
                    Select customFieldGroupEntity.GroupName).ToList().Count() > 0
        End Using
    End Function

#End Region

End Class
End Namespace
