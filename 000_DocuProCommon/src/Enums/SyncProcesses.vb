Imports System.ComponentModel

Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The rows of SyncProcesses: the value is ProcessID and the Description its Name.
    ''' </summary>
    Public Enum SyncProcesses
        <Description("iDoc Sync")>
        iDocSync = 1
    End Enum

End Namespace
