Imports System.ComponentModel

Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The rows of SyncItemTypes: the value is TypeID and the Description its TypeName.
    ''' </summary>
    Public Enum SyncItemTypes
        <Description("Document")>
        Document = 1
        <Description("Image")>
        Image = 2
    End Enum

End Namespace
