Imports System.ComponentModel

Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Dashboard widgets. The value is Widgets.InternalKey and the Description is the widget's Name
    ''' (the migrations insert and find the rows by both). PendingWorkflowTasksWidget is 8, as
    ''' release 2017.2 inserts it; the later widgets follow in release order.
    ''' </summary>
    Public Enum WidgetControls
        <Description("Pending Workflow Tasks")>
        PendingWorkflowTasksWidget = 8
        <Description("Server Clock")>
        ServerClock = 9
        <Description("Find It")>
        FindIt = 10
        <Description("Pending eRecording Tasks")>
        PendingeRecordingTasks = 11
    End Enum

End Namespace
