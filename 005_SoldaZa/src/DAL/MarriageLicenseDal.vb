Imports DocuProCommon.Entities
Imports DocuProCommon.Criteria
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports SoldaZa.Data
Imports System.Data.Entity

Namespace DAL
''' <summary>
''' Reads and updates marriage license data. Each method opens its own context and disposes it
''' before returning, so returned entities are not tracked between calls.
''' </summary>
Public Class MarriageLicenseDal
    ''' <summary>Holds connection string for the current database.</summary>
    Private ReadOnly _connectionString As String

    ''' <summary>Constructs a new <see cref="MarriageLicenseDal"/> using the primary connection string.</summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    ''' <summary>Constructs a new <see cref="MarriageLicenseDal"/> using the specified <see cref="connectionString"/>.</summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    ''' <summary>Retrieves the list of <see cref="MarriageGenderEntity"/>s from the database.</summary>
    ''' <returns>A <see cref="List"/> of <see cref="MarriageGenderEntity"/>s</returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Function GetGenderEntities() As List(Of MarriageGenderEntity)
        Using db As New DocuProDataContext(_connectionString)
            Dim result = From ge In db.MarriageGenderEntities
                         Order By ge.MarriageGenderId
                         Select ge

            Return result.ToList()
        End Using
    End Function

    ''' <summary>Retrieves a <see cref="MarriageLicenseEntity"/> from the database.</summary>
    ''' <returns>The <see cref="MarriageLicenseEntity"/> with the given ID, or Nothing if no match is found.</returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Function GetLicenseEntity(licenseId As Integer) As MarriageLicenseEntity
        Using db As New DocuProDataContext(_connectionString)
            ' SingleOrDefault throws if more than one license has this ID, and returns Nothing if
            ' none does.
            Dim result = (From mle As MarriageLicenseEntity In db.MarriageLicenseEntities
                         Where mle.LicenseID = licenseId
                         Select mle).SingleOrDefault

            Return result
        End Using
    End Function

    ''' <summary>Retrieves the <see cref="MarriageEndReasonEntity"/> from the database for the given <see cref="MarriageEndReasonCriteria"/></summary>
    ''' <param name="criteria">The <see cref="MarriageEndReasonCriteria"/> for this search.</param>
    ''' <returns>A <see cref="MarriageEndReasonEntity"/> from the database.</returns>
    Public Function GetMarriageEndReasonEntity(ByVal criteria As MarriageEndReasonCriteria) As MarriageEndReasonEntity
        Using db As New DocuProDataContext(_connectionString)
            Dim query = (From endReasonEntity In db.MarriageEndReasonEntities
                         Select endReasonEntity)

            ' Both criteria are optional and combine with AND. With neither set, the query covers
            ' the whole table, and SingleOrDefault throws once the table holds more than one row.
            If criteria.EndReasonId.HasValue Then
                query = query.Where(Function(result) result.ReasonID = criteria.EndReasonId.Value)
            End If

            ' A description that is empty or only whitespace is ignored rather than matched.
            If Not String.IsNullOrWhiteSpace(criteria.EndReasonDescription) Then
                query = query.Where(Function(result) result.Reason = criteria.EndReasonDescription)
            End If

            Return query.SingleOrDefault
        End Using
    End Function

    ''' <summary>Retrieves the list of <see cref="MarriageStateFieldEntity"/>s from the database for the given <see cref="MarriageStates"/>.</summary>
    ''' <param name="marriageState">The state to retrieve the fields for.</param>
    ''' <param name="context">The validation context used to filter the fields.</param>
    ''' <returns>A <see cref="List"/> of <see cref="MarriageStateFieldEntity"/>s</returns>
    Public Function GetMarriageFieldsForState(marriageState As MarriageStates, context As FieldValidationContexts) As List(Of MarriageStateFieldEntity)
        Using db As New DocuProDataContext(_connectionString)
            Dim query = From marriageStateFieldEntity In db.MarriageStateFieldEntities
                         Where marriageStateFieldEntity.MarriageStateID = marriageState
                         Select marriageStateFieldEntity

            ' Any context other than Process or Record leaves the query unfiltered and returns
            ' every field row for the state.
            If context = FieldValidationContexts.Process Then
                ' A field is kept when it is either required or only warned about in this context.
                query = query.Where(Function(result) result.RequireProcess Or result.WarnProcess)
            ElseIf context = FieldValidationContexts.Record Then
                query = query.Where(Function(result) result.RequireRecord Or result.WarnRecord)
            End If

            ' Every row already has the requested state, so the effective order is field type,
            ' then SortOrder within each type.
            Return query.OrderBy(Function(result) result.MarriageStateID).ThenBy(Function(result) result.MarriageFieldTypeID).ThenBy(Function(result) result.SortOrder).ToList
        End Using
    End Function

    ''' <summary>Retrieves the list of <see cref="MarriageFieldTypeEntity"/>s from the database.</summary>
    ''' <returns>A <see cref="List"/> of <see cref="MarriageFieldTypeEntity"/>s</returns>
    Public Function GetMarriageFieldTypes() As List(Of MarriageFieldTypeEntity)
        Using db As New DocuProDataContext(_connectionString)
            Dim result = From marriageFieldTypeEntity In db.MarriageFieldTypeEntities
                         Order By marriageFieldTypeEntity.MarriageFieldTypeID
                         Select marriageFieldTypeEntity

            Return result.ToList()
        End Using
    End Function

    ''' <summary>Updates the <see cref="MarriageStateFieldEntity"/>s with the given values for process/record require/warn.</summary>
    Public Sub UpdateMarriageLicenseSettings(marriageStateFieldEntities As List(Of MarriageStateFieldEntity))
        Using db As New DocuProDataContext(_connectionString)
            For Each marriageStateFieldEntity In marriageStateFieldEntities
                ' SingleOrDefault throws if more than one row shares this field and state.
                Dim result = (From mlse In db.MarriageStateFieldEntities
                             Where mlse.MarriageFieldID = marriageStateFieldEntity.MarriageFieldID And
                             mlse.MarriageStateID = marriageStateFieldEntity.MarriageStateID
                             Select mlse).SingleOrDefault

                ' Entities with no matching field and state row are skipped without notice.
                If Not result Is Nothing Then
                    result.RequireProcess = marriageStateFieldEntity.RequireProcess
                    result.RequireRecord = marriageStateFieldEntity.RequireRecord
                    result.WarnProcess = marriageStateFieldEntity.WarnProcess
                    result.WarnRecord = marriageStateFieldEntity.WarnRecord
                    ' Saving inside the loop commits each entity on its own, so if a later save
                    ' throws, the earlier settings stay saved.
                    db.SaveChanges()
                End If
            Next
        End Using
    End Sub
    ''' <summary>Retrieves the <see cref="MarriageRaceEntity"/> from the database for the given <see cref="MarriageRaceCriteria"/></summary>
    ''' <param name="criteria">The <see cref="MarriageRaceCriteria"/> for this search.</param>
    ''' <returns>A <see cref="MarriageRaceEntity"/> from the database.</returns>
    Public Function GetMarriageRaceEntity(ByVal criteria As MarriageRaceCriteria) As MarriageRaceEntity
        Using db As New DocuProDataContext(_connectionString)
            Dim query = (From raceEntity In db.MarriageRaceEntities
                         Select raceEntity)

            ' Same rule as the end reason lookup: unset criteria leave the whole table in the
            ' query, and more than one match throws.
            If criteria.MarriageRaceId.HasValue Then
                query = query.Where(Function(result) result.RaceID = criteria.MarriageRaceId.Value)
            End If

            If Not String.IsNullOrWhiteSpace(criteria.RaceDescription) Then
                query = query.Where(Function(result) result.Race = criteria.RaceDescription)
            End If

            Return query.SingleOrDefault
        End Using
    End Function

    ''' <summary>Retrieves the <see cref="MarriageStateEntity"/> from the database for the given <see cref="StateCriteria"/></summary>
    ''' <param name="criteria">The <see cref="StateCriteria"/> for this search.</param>
    ''' <returns>A <see cref="MarriageStateEntity"/> from the database.</returns>
    Public Function GetMarriageStateEntity(ByVal criteria As StateCriteria) As MarriageStateEntity
        Using db As New DocuProDataContext(_connectionString)
            Dim query = (From stateEntity In db.MarriageStateEntities
                         Select stateEntity)

            ' Same rule as the end reason lookup: unset criteria leave the whole table in the
            ' query, and more than one match throws.
            If criteria.StateId.HasValue Then
                query = query.Where(Function(result) result.MarriageStateID = criteria.StateId.Value)
            End If

            If Not String.IsNullOrWhiteSpace(criteria.StateAbbreviation) Then
                query = query.Where(Function(result) result.StateAbbreviation = criteria.StateAbbreviation)
            End If

            Return query.SingleOrDefault
        End Using
    End Function

    ''' <summary>Retrieves the list of <see cref="MarriageRaceEntity"></see>s using the given criteria.</summary>
    ''' <returns>A <see cref="List"/> of <see cref="MarriageRaceEntity"></see>s</returns>
    Public Function GetRaces(onlyRacesWithExportValue As Boolean, includeInactive As Boolean) As List(Of MarriageRaceEntity)
        Using db As New DocuProDataContext(_connectionString)
            Dim result = From re In db.MarriageRaceEntities
                         Order By re.SortOrder
                         Select re

            If onlyRacesWithExportValue Then
                result = result.Where(Function(item) item.ExportValue.HasValue)
            End If

            If Not includeInactive Then
                ' A race whose Active value is null counts as inactive.
                result = result.Where(Function(item) item.Active.HasValue AndAlso item.Active.Value)
            End If

            ' The ordering and both filters form one query that only runs here.
            Return result.ToList
        End Using
    End Function
    ''' <summary>Retrieves the Export Value for the given Race ID.</summary>
    ''' <param name="raceID">The Race ID to retrieve the Export Value for.</param>
    ''' <returns>The Race ExportValue for the given raceID, or Nothing if no match is found.</returns>
    Public Function GetRaceExportValue(ByVal raceID As Integer) As Nullable(Of Integer)
        Using db As New DocuProDataContext(_connectionString)
            ' Nothing comes back both when no race has this ID and when the race has no export
            ' value, so a caller cannot tell the two apart.
            Dim raceExportValue = (From race As MarriageRaceEntity In db.MarriageRaceEntities
                                   Where race.RaceID = raceID).Select(Function(race) race.ExportValue).SingleOrDefault()
            Return raceExportValue
        End Using
    End Function

    ''' <summary>Checks whether a license number is already in use by any other license.</summary>
    ''' <returns>True or False whether the given License Number is already in use.</returns>
    Public Function IsLicenseNumberUsed(ByVal licenseNumberToCheck As String, licenseIdToIgnore As Integer) As Boolean
        Using db As New DocuProDataContext(_connectionString)
            ' The ignored ID keeps the license being edited from matching its own number.
            Dim marriageLicenseEntities = db.MarriageLicenseEntities.
                                           Where(Function(marriageLicenseEntity) marriageLicenseEntity.LicenseNumber = licenseNumberToCheck And
                                                 marriageLicenseEntity.LicenseID <> licenseIdToIgnore).
                                           Select(Function(marriageLicenseEntity) marriageLicenseEntity.LicenseID).ToList()

            Return marriageLicenseEntities.Any

        End Using
    End Function

    ''' <summary>
    ''' Checks whether any license already carries this master control number. No license is
    ''' excluded, so checking an existing license against its own number returns True.
    ''' </summary>
    Public Function IsMasterControlNumberUsed(masterControlNumber As String) As Boolean
        Using db As New DocuProDataContext(_connectionString)
            Dim marriageLicenseEntities = db.MarriageLicenseEntities.
                                           Where(Function(marriageLicenseEntity) marriageLicenseEntity.MasterControlNumber = masterControlNumber).ToList()

            Return marriageLicenseEntities.Any

        End Using
    End Function
End Class
End Namespace
