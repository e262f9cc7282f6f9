Option Strict On
Option Explicit On

Imports System
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Runtime.Serialization

<Assembly: EdmSchemaAttribute()>
<Assembly: EdmRelationshipAttribute("eRecordingModel", "FK_dbo_TemporaryERecordingDocumentFields_dbo_TemporaryERecordingDocumentFieldTypes_ERecordingDocTempFieldID", "TemporaryERecordingDocumentFieldType", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(TemporaryERecordingDocumentFieldType), "TemporaryERecordingDocumentField", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(TemporaryERecordingDocumentField))>
<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="UserWorkflowTask")>  _
<Serializable(),  _
 DataContractAttribute(IsReference:=true)>  _
Partial Public Class UserWorkflowTask
    Inherits EntityObject
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property UserWorkflowTaskID() As Integer
        Get
            Return Me._UserWorkflowTaskID
        End Get
        Set
            If (Me._UserWorkflowTaskID <> value) Then
                Me.ReportPropertyChanging("UserWorkflowTaskID")
                Me._UserWorkflowTaskID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("UserWorkflowTaskID")
            End If
        End Set
    End Property
    Private _UserWorkflowTaskID As Integer
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property UserID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._UserID
        End Get
        Set
            Me.ReportPropertyChanging("UserID")
            Me._UserID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("UserID")
        End Set
    End Property
    Private _UserID As Global.System.Nullable(Of Integer)
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property TaskID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._TaskID
        End Get
        Set
            Me.ReportPropertyChanging("TaskID")
            Me._TaskID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("TaskID")
        End Set
    End Property
    Private _TaskID As Global.System.Nullable(Of Integer)
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property DefaultView() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._DefaultView
        End Get
        Set
            Me.ReportPropertyChanging("DefaultView")
            Me._DefaultView = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DefaultView")
        End Set
    End Property
    Private _DefaultView As Global.System.Nullable(Of Boolean)
    
    '''<summary>
    '''Create a new UserWorkflowTask object.
    '''</summary>
    '''<param name="userWorkflowTaskID">Initial value of the UserWorkflowTaskID property.</param>
    Public Shared Function CreateUserWorkflowTask(ByVal userWorkflowTaskID As Integer) As UserWorkflowTask
        Dim entity As UserWorkflowTask = New UserWorkflowTask()
        entity.UserWorkflowTaskID = userWorkflowTaskID
        Return entity
    End Function

    
End Class

<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="WorkflowSchemaTask")>  _
<Serializable(),  _
 DataContractAttribute(IsReference:=true)>  _
Partial Public Class WorkflowSchemaTask
    Inherits EntityObject
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property WorkflowSchemaTaskID() As Integer
        Get
            Return Me._WorkflowSchemaTaskID
        End Get
        Set
            If (Me._WorkflowSchemaTaskID <> value) Then
                Me.ReportPropertyChanging("WorkflowSchemaTaskID")
                Me._WorkflowSchemaTaskID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("WorkflowSchemaTaskID")
            End If
        End Set
    End Property
    Private _WorkflowSchemaTaskID As Integer
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property SchemaID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._SchemaID
        End Get
        Set
            Me.ReportPropertyChanging("SchemaID")
            Me._SchemaID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SchemaID")
        End Set
    End Property
    Private _SchemaID As Global.System.Nullable(Of Integer)
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property TaskID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._TaskID
        End Get
        Set
            Me.ReportPropertyChanging("TaskID")
            Me._TaskID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("TaskID")
        End Set
    End Property
    Private _TaskID As Global.System.Nullable(Of Integer)
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property TaskOrder() As Global.System.Nullable(Of Integer)
        Get
            Return Me._TaskOrder
        End Get
        Set
            Me.ReportPropertyChanging("TaskOrder")
            Me._TaskOrder = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("TaskOrder")
        End Set
    End Property
    Private _TaskOrder As Global.System.Nullable(Of Integer)
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property DueInHours() As Global.System.Nullable(Of Integer)
        Get
            Return Me._DueInHours
        End Get
        Set
            Me.ReportPropertyChanging("DueInHours")
            Me._DueInHours = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DueInHours")
        End Set
    End Property
    Private _DueInHours As Global.System.Nullable(Of Integer)
    
    '''<summary>
    '''Create a new WorkflowSchemaTask object.
    '''</summary>
    '''<param name="workflowSchemaTaskID">Initial value of the WorkflowSchemaTaskID property.</param>
    Public Shared Function CreateWorkflowSchemaTask(ByVal workflowSchemaTaskID As Integer) As WorkflowSchemaTask
        Dim entity As WorkflowSchemaTask = New WorkflowSchemaTask()
        entity.WorkflowSchemaTaskID = workflowSchemaTaskID
        Return entity
    End Function

    
End Class

<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="WorkflowStep")>  _
<Serializable(),  _
 DataContractAttribute(IsReference:=true)>  _
Partial Public Class WorkflowStep
    Inherits EntityObject
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            If (Me._ID <> value) Then
                Me.ReportPropertyChanging("ID")
                Me._ID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ID")
            End If
        End Set
    End Property
    Private _ID As Integer
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set
            Me.ReportPropertyChanging("Name")
            Me._Name = StructuralObject.SetValidValue(value, false)
            Me.ReportPropertyChanged("Name")
        End Set
    End Property
    Private _Name As String
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Instance() As String
        Get
            Return Me._Instance
        End Get
        Set
            Me.ReportPropertyChanging("Instance")
            Me._Instance = StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("Instance")
        End Set
    End Property
    Private _Instance As String
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Description() As String
        Get
            Return Me._Description
        End Get
        Set
            Me.ReportPropertyChanging("Description")
            Me._Description = StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("Description")
        End Set
    End Property
    Private _Description As String
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Active() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Active
        End Get
        Set
            Me.ReportPropertyChanging("Active")
            Me._Active = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Active")
        End Set
    End Property
    Private _Active As Global.System.Nullable(Of Boolean)
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Sort() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Sort
        End Get
        Set
            Me.ReportPropertyChanging("Sort")
            Me._Sort = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Sort")
        End Set
    End Property
    Private _Sort As Global.System.Nullable(Of Integer)
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property IsUserDefined() As Boolean
        Get
            Return Me._IsUserDefined
        End Get
        Set
            Me.ReportPropertyChanging("IsUserDefined")
            Me._IsUserDefined = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsUserDefined")
        End Set
    End Property
    Private _IsUserDefined As Boolean
    
    '''<summary>
    '''Create a new WorkflowStep object.
    '''</summary>
    '''<param name="id">Initial value of the ID property.</param>
    '''<param name="name">Initial value of the Name property.</param>
    '''<param name="isUserDefined">Initial value of the IsUserDefined property.</param>
    Public Shared Function CreateWorkflowStep(ByVal id As Integer, ByVal name As String, ByVal isUserDefined As Boolean) As WorkflowStep
        Dim entity As WorkflowStep = New WorkflowStep()
        entity.ID = id
        entity.Name = name
        entity.IsUserDefined = isUserDefined
        Return entity
    End Function

    
End Class

<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="WorkflowTask")>  _
<Serializable(),  _
 DataContractAttribute(IsReference:=true)>  _
Partial Public Class WorkflowTask
    Inherits EntityObject
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property TaskID() As Integer
        Get
            Return Me._TaskID
        End Get
        Set
            If (Me._TaskID <> value) Then
                Me.ReportPropertyChanging("TaskID")
                Me._TaskID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("TaskID")
            End If
        End Set
    End Property
    Private _TaskID As Integer
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property TaskName() As String
        Get
            Return Me._TaskName
        End Get
        Set
            Me.ReportPropertyChanging("TaskName")
            Me._TaskName = StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("TaskName")
        End Set
    End Property
    Private _TaskName As String
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property ReportSort() As Global.System.Nullable(Of Integer)
        Get
            Return Me._ReportSort
        End Get
        Set
            Me.ReportPropertyChanging("ReportSort")
            Me._ReportSort = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ReportSort")
        End Set
    End Property
    Private _ReportSort As Global.System.Nullable(Of Integer)
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Group() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Group
        End Get
        Set
            Me.ReportPropertyChanging("Group")
            Me._Group = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Group")
        End Set
    End Property
    Private _Group As Global.System.Nullable(Of Integer)
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Type() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Type
        End Get
        Set
            Me.ReportPropertyChanging("Type")
            Me._Type = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Type")
        End Set
    End Property
    Private _Type As Global.System.Nullable(Of Integer)
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property TaskKey() As Global.System.Nullable(Of Integer)
        Get
            Return Me._TaskKey
        End Get
        Set
            Me.ReportPropertyChanging("TaskKey")
            Me._TaskKey = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("TaskKey")
        End Set
    End Property
    Private _TaskKey As Global.System.Nullable(Of Integer)
    
    '''<summary>
    '''Create a new WorkflowTask object.
    '''</summary>
    '''<param name="taskID">Initial value of the TaskID property.</param>
    Public Shared Function CreateWorkflowTask(ByVal taskID As Integer) As WorkflowTask
        Dim entity As WorkflowTask = New WorkflowTask()
        entity.TaskID = taskID
        Return entity
    End Function

    
End Class

<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="WorkflowTaskActionItem")>  _
<Serializable(),  _
 DataContractAttribute(IsReference:=true)>  _
Partial Public Class WorkflowTaskActionItem
    Inherits EntityObject
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            If (Me._ID <> value) Then
                Me.ReportPropertyChanging("ID")
                Me._ID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ID")
            End If
        End Set
    End Property
    Private _ID As Integer
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property TaskID() As Integer
        Get
            Return Me._TaskID
        End Get
        Set
            Me.ReportPropertyChanging("TaskID")
            Me._TaskID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("TaskID")
        End Set
    End Property
    Private _TaskID As Integer
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property ActionItemID() As Integer
        Get
            Return Me._ActionItemID
        End Get
        Set
            Me.ReportPropertyChanging("ActionItemID")
            Me._ActionItemID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ActionItemID")
        End Set
    End Property
    Private _ActionItemID As Integer
    
    '''<summary>
    '''Create a new WorkflowTaskActionItem object.
    '''</summary>
    '''<param name="id">Initial value of the ID property.</param>
    '''<param name="taskID">Initial value of the TaskID property.</param>
    '''<param name="actionItemID">Initial value of the ActionItemID property.</param>
    Public Shared Function CreateWorkflowTaskActionItem(ByVal id As Integer, ByVal taskID As Integer, ByVal actionItemID As Integer) As WorkflowTaskActionItem
        Dim entity As WorkflowTaskActionItem = New WorkflowTaskActionItem()
        entity.ID = id
        entity.TaskID = taskID
        entity.ActionItemID = actionItemID
        Return entity
    End Function

    
End Class

<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="WorkflowTaskStep")>  _
<Serializable(),  _
 DataContractAttribute(IsReference:=true)>  _
Partial Public Class WorkflowTaskStep
    Inherits EntityObject
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            If (Me._ID <> value) Then
                Me.ReportPropertyChanging("ID")
                Me._ID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ID")
            End If
        End Set
    End Property
    Private _ID As Integer
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property WorkflowTaskID() As Integer
        Get
            Return Me._WorkflowTaskID
        End Get
        Set
            Me.ReportPropertyChanging("WorkflowTaskID")
            Me._WorkflowTaskID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("WorkflowTaskID")
        End Set
    End Property
    Private _WorkflowTaskID As Integer
    
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property WorkflowStepID() As Integer
        Get
            Return Me._WorkflowStepID
        End Get
        Set
            Me.ReportPropertyChanging("WorkflowStepID")
            Me._WorkflowStepID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("WorkflowStepID")
        End Set
    End Property
    Private _WorkflowStepID As Integer
    
    '''<summary>
    '''Create a new WorkflowTaskStep object.
    '''</summary>
    '''<param name="id">Initial value of the ID property.</param>
    '''<param name="workflowTaskID">Initial value of the WorkflowTaskID property.</param>
    '''<param name="workflowStepID">Initial value of the WorkflowStepID property.</param>
    Public Shared Function CreateWorkflowTaskStep(ByVal id As Integer, ByVal workflowTaskID As Integer, ByVal workflowStepID As Integer) As WorkflowTaskStep
        Dim entity As WorkflowTaskStep = New WorkflowTaskStep()
        entity.ID = id
        entity.WorkflowTaskID = workflowTaskID
        entity.WorkflowStepID = workflowStepID
        Return entity
    End Function

    
End Class
