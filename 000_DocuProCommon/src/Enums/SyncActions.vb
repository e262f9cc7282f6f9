Imports System.ComponentModel

Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The rows of SyncActions: the value is ActionID and the Description its ActionDescription.
    ''' </summary>
    Public Enum SyncActions
        <Description("Add")>
        Add = 1
        <Description("Add or Update")>
        AddOrUpdate = 2
        <Description("Remove")>
        Remove = 3
    End Enum

End Namespace
