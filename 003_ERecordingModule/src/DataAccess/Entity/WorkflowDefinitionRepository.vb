' Supplies the workflow step definitions for one queue, whose id is fixed at construction.
' FindGroup reads the steps linked to that queue from the entity context, keeps the active ones as
' definitions, and caches them; FindBy and the Item getter search only that cache, so they find
' nothing until FindGroup or the Item setter has filled it. A failed lookup yields a new empty
' WorkflowDefinition rather than Nothing. A private helper builds a fixed XML step list as text,
' chosen by the same queue id.
#Region " Namespace(s) "

Imports Utilities
Imports Utilities.Workflow

#End Region

Namespace DataAccess.Entity

  Public Class WorkflowDefinitionRepository
    Implements IWorkflowDefinitionRepository

#Region " Declarations "

    ''' <summary>
    ''' Starts empty, so lookups made before FindGroup fall through to a default definition;
    ''' FindGroup replaces the whole list.
    ''' </summary>
    Private _steps As New List(Of IWorkflowDefinition)
    ''' <summary>
    ''' Matched against WorkflowTaskID to pick which steps belong to this repository.
    ''' </summary>
    Private _currentQueueId As Integer

#End Region

#Region " Constructors "

    Public Sub New(ByVal currentQueueID As Integer)

      _currentQueueId = currentQueueID

    End Sub

#End Region

    ''' <summary>
    ''' Returns the first cached step, in list order, whose ClassInstanceName equals the key.
    ''' </summary>
    Public Function FindBy(ByVal key As Object) As IWorkflowDefinition Implements IWorkflowDefinitionRepository.FindBy

      If _steps IsNot Nothing Then

        Dim def As IWorkflowDefinition

        def = _steps.Find(Function(wf) wf.ClassInstanceName = key)

        If def IsNot Nothing Then Return def

      End If

      ' Callers always get an object back, so they can read properties without a null check.
      Return New WorkflowDefinition

    End Function

    Public Property Item(ByVal key As Object) As IWorkflowDefinition Implements IWorkflowDefinitionRepository.Item
      Get

        If _steps IsNot Nothing Then

          Dim def As IWorkflowDefinition

          ' Matches on StepOrder, so a key of 2 finds the step whose Sort column held "2".
          def = _steps.Find(Function(wf) wf.StepOrder = key)

          If def IsNot Nothing Then Return def

        End If

        Return New WorkflowDefinition

      End Get
      Set(ByVal value As IWorkflowDefinition)

        If _steps IsNot Nothing Then

          ' The key is ignored and the value is appended, so duplicates are kept; a later
          ' FindGroup discards anything added here.
          _steps.Add(value)

        End If

      End Set
    End Property

    Public Function FindGroup() As IList(Of IWorkflowDefinition) Implements IWorkflowDefinitionRepository.FindGroup

      Dim _returnList As New List(Of IWorkflowDefinition)

      Using context As docupro_eRecordingEntities = Repository.GetContext()

        Dim workflowDefinition As WorkflowDefinition

        ' The join keeps only steps that have a task-step row for the current queue id.
        For Each tSequence As WorkflowStep In From workflowStep In
                                                context.WorkflowSteps Join
                                            workflowTaskSteps In context.WorkflowTaskSteps
                                                                  On workflowStep.ID Equals workflowTaskSteps.WorkflowStepID
                                              Where workflowTaskSteps.WorkflowTaskID = _currentQueueId
                                            Select workflowStep

          ' Active is stored as text; Boolean.Parse throws a FormatException on anything other
          ' than True or False. Inactive steps are skipped entirely, so every definition added has
          ' Enabled set to True.
          Dim isActive As Boolean = Boolean.Parse(tSequence.Active)
          If isActive Then

            workflowDefinition = New WorkflowDefinition

            With workflowDefinition

              .Name = tSequence.Name
              ' A Sort value that is not a whole number throws here and aborts the whole load.
              .StepOrder = Integer.Parse(tSequence.Sort)
              .ClassInstanceName = tSequence.Instance
              .Enabled = isActive
              ' An empty or missing value counts as not user-defined instead of failing to parse.
              .IsUserDefined = If(Not String.IsNullOrEmpty(CStr(tSequence.IsUserDefined)), Boolean.Parse(tSequence.IsUserDefined), False)

            End With

            _returnList.Add(workflowDefinition)

          End If

        Next

        ' The cache is replaced with the same list that is returned, so later lookups see exactly
        ' this set.
        _steps = _returnList

      End Using

      Return _returnList

    End Function


    Private Function GetEnabledWorkflows() As String

      ' The three-step list is the default; queues 7 and 8 overwrite it below, and any other id
      ' keeps it.
      Dim xdoc As XDocument = _
          New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
      With xdoc

        .Add(<Workflows>
               <Workflow name="Process eRecording Package">
                 <Step name="Create Receipt">
                   <Instance>ERecordingModule.Workflow.CreateReceipt</Instance>
                   <Order>1</Order>
                   <Enabled>True</Enabled>
                 </Step>
                 <Step name="Accept or Reject">
                   <Instance>ERecordingModule.Workflow.ChangeStatus</Instance>
                   <Order>2</Order>
                   <Enabled>True</Enabled>
                 </Step>
                 <Step name="Close tab">
                   <Instance>ERecordingModule.Workflow.CloseTab</Instance>
                   <Order>3</Order>
                   <Enabled>True</Enabled>
                 </Step>
               </Workflow>
             </Workflows>)

      End With

      Select Case Me._currentQueueId

        ' Queues 7 and 8 get the same two steps: MovePackage at order 1, then CloseTab at order 2.
        Case 7

          xdoc = New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
          With xdoc

            .Add(<Workflows>
                   <Workflow name="Process eRecording Package">
                     <Step name="Close tab">
                       <Instance>ERecordingModule.Workflow.MovePackage</Instance>
                       <Order>1</Order>
                       <Enabled>True</Enabled>
                     </Step>
                     <Step name="Close tab">
                       <Instance>ERecordingModule.Workflow.CloseTab</Instance>
                       <Order>2</Order>
                       <Enabled>True</Enabled>
                     </Step>
                   </Workflow>
                 </Workflows>)

          End With

        Case 8

          xdoc = New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
          With xdoc

            .Add(<Workflows>
                   <Workflow name="Process eRecording Package">
                     <Step name="Close tab">
                       <Instance>ERecordingModule.Workflow.MovePackage</Instance>
                       <Order>1</Order>
                       <Enabled>True</Enabled>
                     </Step>
                     <Step name="Close tab">
                       <Instance>ERecordingModule.Workflow.CloseTab</Instance>
                       <Order>2</Order>
                       <Enabled>True</Enabled>
                     </Step>
                   </Workflow>
                 </Workflows>)

          End With

        Case 9

      End Select

      ' XDocument.ToString leaves out the XML declaration, so the text begins at the Workflows
      ' element.
      Return xdoc.ToString

    End Function

    Public ReadOnly Property ExecutingAssembly() As String Implements IWorkflowDefinitionRepository.ExecutingAssembly
      Get
        ' The full display name of the assembly that contains this class.
        Return System.Reflection.Assembly.GetExecutingAssembly.FullName
      End Get
    End Property

  End Class

End Namespace
