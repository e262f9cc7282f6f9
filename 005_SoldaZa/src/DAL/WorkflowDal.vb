' Reads and updates workflow data through DocuProDataContext: the task a document is waiting in,
' schemas and tasks for pick lists, per-task option values, auto-index confidence thresholds and
' user access to tasks. Each method opens its own context on the connection string fixed at
' construction and disposes it before returning, so no tracked entities carry over between calls.
' A document's pending step is an event log row whose EventDateTime is still empty.
' DeletePendingEventLogs removes that row, and GetDocumentCurrentState reads the task it points
' to. Task options are named option rows joined to per-task value rows; GetTaskOptionValue reads
' them and SaveTaskOption inserts or updates them.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Criteria
Imports SoldaZa.Data
Imports System.Data.Entity
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports DocuProCommon.Reports.POCO
Imports MoreLinq

Namespace DAL
Public Class WorkflowDal

    ''' <summary>
    ''' Connection string for every context this class opens; set once by either constructor and
    ''' never changed.
    ''' </summary>
    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Untestable)>
    Public Sub New()
        ' Without an argument, the connection string comes from the application settings.
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Untestable)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TightRuntimeCoupling)>
    Public Sub DeletePendingEventLogs(documentId As Int32)
        Using context As New DocuProDataContext(_connectionString)
            ' SingleOrDefault throws if the document has more than one undated event log row, so
            ' this relies on there being at most one pending entry per item.
            Dim eventLogEntity = (From entry In context.EventLogEntities
                                 Where entry.EventDateTime.HasValue = False AndAlso
                                 entry.ItemId = documentId
                                 Select entry).SingleOrDefault()

            ' If nothing is pending, nothing is removed and nothing is saved.
            If eventLogEntity IsNot Nothing Then
                context.EventLogEntities.Remove(eventLogEntity)
                context.SaveChanges()
            End If
        End Using
    End Sub

    Public Function GetDocumentCurrentState(documentId As Int32) As DocumentWorkflowState
        Dim documentWorkflowState As New DocumentWorkflowState
        Using context As New DocuProDataContext(_connectionString)
            ' Joins tasks to the document's undated event log rows and takes the first match, so
            ' several pending rows do not throw here. When none exists, the returned state keeps
            ' its default values rather than being Nothing.
            Dim workflowTask = (From workflowTaskEntity In context.WorkflowTaskEntities
                Join eventLogEntity In context.EventLogEntities
                On workflowTaskEntity.TaskId Equals eventLogEntity.WorkflowTaskId
                Where eventLogEntity.EventDateTime.HasValue = False AndAlso eventLogEntity.ItemId = documentId
                Select workflowTaskEntity).FirstOrDefault()
            If workflowTask IsNot Nothing Then
                documentWorkflowState.TaskId = workflowTask.TaskId
                documentWorkflowState.TaskKey = workflowTask.TaskKey
                documentWorkflowState.TaskName = workflowTask.TaskName
            End If
        End Using
        Return documentWorkflowState
    End Function

    Public Function GetERecordingWorkflowSchemaEntityByInstrument(instrumentID As Integer) As WorkflowSchemaEntity
        Using context As New DocuProDataContext(_connectionString)
            ' Follows the instrument's ERecordingSchemaId to its schema. Returns Nothing when the
            ' instrument or the schema is missing, and throws if the join yields more than one
            ' row.
            Return (From ie In context.InstrumentEntities
                    Join wse In context.WorkflowSchemaEntities On ie.ERecordingSchemaId Equals wse.SchemaId
                    Where ie.InstrumentId = instrumentID
                    Select wse
                   ).SingleOrDefault()
        End Using
    End Function

    Public Function GetSchemasForDropDown(criteria As WorkflowSchemaCriteria) As List(Of StandardComboBoxItem)
        Dim workflowSchemaEntities As List(Of StandardComboBoxItem) = New List(Of StandardComboBoxItem)
        Using context As New DocuProDataContext(_connectionString)
            Dim query = (From wse In context.WorkflowSchemaEntities Select wse)


            ' None means no filter. Any other value keeps only schemas that are linked through
            ' WorkflowSchemaTaskEntities to at least one task of that type.
            If criteria.WorkflowTaskTypeFilter <> WorkflowTaskTypes.None Then

                ' Task ids are loaded into a list first so that the next query can test them with
                ' Contains.
                Dim filteredTaskIds As List(Of Integer) = (From wte In context.WorkflowTaskEntities
                                                           Where wte.Type = CType(criteria.WorkflowTaskTypeFilter, Int32)
                                                           Select wte.TaskId).ToList()
                ' Schema-task rows without a SchemaId are skipped, and each schema id appears only
                ' once.
                Dim filteredSchemaIds As List(Of Integer) = (From wste In context.WorkflowSchemaTaskEntities
                                                             Where filteredTaskIds.Contains(CInt(wste.TaskId)) And wste.SchemaId.HasValue
                                                             Select wste.SchemaId.Value).Distinct().ToList()

                query = (From wse In query
                         Where filteredSchemaIds.Contains(wse.SchemaId)
                         Select wse)
            End If

            ' MoreLinq's DistinctBy runs on the name-sorted rows and keeps the first item for each
            ' SchemaId, so a duplicated schema shows once and stays in name order.
            workflowSchemaEntities = (From wse In query
                                      Order By wse.SchemaName
                                      Select New StandardComboBoxItem() With {.DisplayText = wse.SchemaName, .Value = wse.SchemaId}).DistinctBy(Function(s) s.Value).ToList()
        End Using
        Return workflowSchemaEntities
    End Function

    Public Function GetTaskOptionValue(optionKey As String, taskId As Integer) As String
        Dim optionValue As String = String.Empty
        Using context As New DocuProDataContext(_connectionString)
            Dim optionQuery = (From wtove In context.WorkflowTaskOptionValueEntities
                    Join wto In context.WorkflowTaskOptionEntities On wtove.WorkflowTaskOptionId Equals wto.OptionId
                    Where wto.OptionName = optionKey And wtove.WorkflowTaskId = taskId
                    Select taskOptionValue = wtove.OptionValue
                    )
            ' Any is checked first so that a missing option gives an empty string. SingleOrDefault
            ' still throws if the task has more than one value for the option. The name is
            ' compared with =, while SaveTaskOption lowercases both sides.
            optionValue = If(optionQuery.Any(), optionQuery.SingleOrDefault(), String.Empty)
        End Using

        Return optionValue
    End Function

    Public Function GetWorkflowTasks(criteria As WorkflowTaskCriteria) As List(Of WorkflowTask)
        Dim workflowTasks As List(Of WorkflowTask) = New List(Of WorkflowTask)
        Using context As New DocuProDataContext(_connectionString)
            ' A missing ReportSort becomes 1000. For example, tasks sorted 5, none and 20 come out
            ' as 5, 20 and then the unsorted one.
            Dim query = (From wte In context.WorkflowTaskEntities
                         Select New WorkflowTask With {.TaskId = wte.TaskId, .TaskName = wte.TaskName,
                                        .SortOrder = If(wte.ReportSort.HasValue, wte.ReportSort.Value, 1000),
                                        .Group = wte.Group, .Type = CType(wte.Type, WorkflowTaskTypes),
                                        .TaskKey = CType(wte.TaskKey, WorkflowTaskKeys?)})

            If criteria.TypeFilter.HasValue Then
                query = (From item In query Where item.Type = criteria.TypeFilter)
            End If

            ' ExcludedTaskKeys must not be Nothing, because Any is called on it every time.
            If criteria.ExcludedTaskKeys.Any() Then
                query = (From item In query Where Not criteria.ExcludedTaskKeys.Contains(item.TaskKey))
            End If

            ' Sorting happens in memory after ToList. OrderBy is stable there, so tasks with equal
            ' SortOrder keep the order the database returned.
            workflowTasks = (From workflowTask In query.ToList()
                             Order By workflowTask.SortOrder).ToList()
        End Using
        Return workflowTasks
    End Function

    Public Function GetAutoIndexConfidences() As List(Of AutoIndexConfidence)
        Dim autoIndexConfidences As List(Of AutoIndexConfidence)
        Using context As New DocuProDataContext(_connectionString)
            ' Only fields that have a minimum confidence set are returned, each paired with its
            ' FieldKey.
            autoIndexConfidences = (From fields In context.WorkflowFieldEntities
                                    Where fields.MinAutoIndexConfidence IsNot Nothing
                                    Select New AutoIndexConfidence With {
                                        .FieldKey = fields.FieldKey,
                                        .MinAutoIndexConfidence = If(fields.MinAutoIndexConfidence.HasValue, fields.MinAutoIndexConfidence.Value, 0)
                                            }).ToList()
        End Using
        Return autoIndexConfidences
    End Function

    Public Sub SaveTaskOption(taskID As Integer, optionKey As String, optionValue As String)
        Using context As New DocuProDataContext(_connectionString)
            ' The option name is matched case-insensitively. An unknown name gives 0 from
            ' SingleOrDefault, and then nothing is saved.
            Dim optionId As Integer = (From wtoe In context.WorkflowTaskOptionEntities
                                       Where wtoe.OptionName.ToLower() = optionKey.ToLower()
                                       Select taskOptionId = wtoe.OptionId).SingleOrDefault()
            If optionId > 0 Then
                Dim workflowTaskOptionValueEntity = (From wtove In context.WorkflowTaskOptionValueEntities
                                                     Where wtove.WorkflowTaskId = taskID And wtove.WorkflowTaskOptionId = optionId
                                                     Select wtove).SingleOrDefault()
                ' Inserts a value row when the task has none for this option; otherwise it
                ' overwrites the existing value. SingleOrDefault throws if duplicates exist.
                If workflowTaskOptionValueEntity Is Nothing Then
                    workflowTaskOptionValueEntity = New WorkflowTaskOptionValueEntity()
                    workflowTaskOptionValueEntity.OptionValue = optionValue
                    workflowTaskOptionValueEntity.WorkflowTaskId = taskID
                    workflowTaskOptionValueEntity.WorkflowTaskOptionId = optionId
                    context.WorkflowTaskOptionValueEntities.Add(workflowTaskOptionValueEntity)
                Else
                    workflowTaskOptionValueEntity.OptionValue = optionValue
                End If
                context.SaveChanges()
            End If
        End Using
    End Sub

    Public Function UserHasAccess(taskId As Integer, userId As Integer) As Boolean
        Dim hasAccess As Boolean
        Using context As New DocuProDataContext(_connectionString)
            ' Access comes only from an explicit user-task row; if there is no row, the result is
            ' False.
            hasAccess = (From userTasks In context.UserWorkflowTaskEntities Where userTasks.TaskId = taskId And userTasks.UserId = userId).Any()
        End Using
        Return hasAccess
    End Function

End Class
End Namespace
