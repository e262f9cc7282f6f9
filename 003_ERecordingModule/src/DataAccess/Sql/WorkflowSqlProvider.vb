' Loads workflow tasks from the database and keeps a list of them for lookup by key.
' GetQueuesForInstrumentType replaces that list with the tasks of the schema linked to an
' instrument code. The Item property reads and changes only that list, while FindBy always queries
' the database.
Imports Utilities.Common
Imports Utilities.Extensions
Imports Utilities.Workflow
Imports ERecordingModule.Domain

Namespace DataAccess.Sql
    Public Class WorkflowSqlProvider
        Inherits ADataHelper
        Implements IWorkflowTaskRepository

        ''' <summary>
        ''' Starts empty, so Item returns Nothing until GetQueuesForInstrumentType runs or a task is
        ''' set through Item.
        ''' </summary>
        Private _tasks As New List(Of IWorkflowTask)

        Public Function FindBy(key As Object) As IWorkflowTask Implements IWorkflowTaskRepository.FindBy
            Dim value As Integer = 0
            ' A Nothing key returns Nothing, and a key whose text parses as an integer is queried;
            ' any other key throws. For example, the string "12" looks up TaskID 12.
            If key Is Nothing Then
                Return Nothing
            ElseIf Integer.TryParse(key.ToString(), value) Then
                Dim task As IWorkflowTask = GetSingleItemQuery(Of IWorkflowTask)("SELECT * FROM WorkflowTasks WHERE WorkflowTasks.TaskID = @TaskID", AddressOf GetWorkflowTaskFromReader, New Parameter("@TaskID", value))
                Return task
            Else
                Throw New InvalidCastException("The key for the WorkflowTask query must be an integer.")
            End If
        End Function

        Public Function GetQueuesForInstrumentType(code As String) As List(Of IWorkflowTask)

            ' Instruments.eRecordingSchemaID links the instrument code to a workflow schema, whose
            ' tasks are collected through WorkflowSchemaTasks.
            Dim list As IEnumerable(Of IWorkflowTask) = GetList(Of IWorkflowTask)("SELECT WorkflowTasks.* FROM WorkflowSchemas INNER JOIN WorkflowSchemaTasks ON WorkflowSchemas.SchemaID = WorkflowSchemaTasks.SchemaID INNER JOIN WorkflowTasks ON WorkflowSchemaTasks.TaskID = WorkflowTasks.TaskID INNER JOIN Instruments ON WorkflowSchemas.SchemaID = Instruments.eRecordingSchemaID WHERE Instruments.Code = @InstrumentCode",
                                                     AddressOf GetWorkflowTaskFromReader, New Parameter("@InstrumentCode", code))
            _tasks = list
            Return list
        End Function

        Private Function GetWorkflowTaskFromReader(reader As IDataReader) As IWorkflowTask
            Dim queue As New QueueTask
            queue.Id = GetInt(reader, reader.GetOrdinal("TaskID"))
            queue.Name = GetString(reader, reader.GetOrdinal("TaskName"))
            queue.Group = GetInt(reader, reader.GetOrdinal("Group"))
            queue.Priority = GetInt(reader, reader.GetOrdinal("ReportSort"))
            Return queue
        End Function

        Public Property Item(key As Object) As IWorkflowTask Implements IWorkflowTaskRepository.Item
            Get
                ' The key must not be Nothing, because ToString is called on it. A key that is not
                ' an integer returns Nothing.
                Dim value As String = key.ToString
                If value.IsInteger Then
                    Dim task = _tasks.Find(Function(ByVal t) t.Id = Integer.Parse(value))
                    If task IsNot Nothing Then Return task
                End If
                Return Nothing
            End Get
            Set(value As IWorkflowTask)
                Dim k As String = key.ToString
                If k.IsInteger Then
                    Dim task = _tasks.Find(Function(ByVal t) t.Id = Integer.Parse(k))
                    ' A task with the same Id is replaced in place; otherwise the value is
                    ' appended. A non-integer key leaves the list unchanged.
                    If task IsNot Nothing Then
                        _tasks(_tasks.IndexOf(task)) = value
                    Else
                        _tasks.Add(value)
                    End If
                End If
            End Set
        End Property
    End Class

End Namespace
