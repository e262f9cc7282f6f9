Imports System.ComponentModel

Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The kinds of menu shortcut. The value is MenuItemTypes.MenuItemTypeID and the Description
    ''' its text (at most 25 characters).
    ''' </summary>
    Public Enum MenuItemTypes
        <Description("Configuration")>
        Config = 1
        <Description("Report")>
        Report = 2
        <Description("Search")>
        Search = 3
        <Description("Action")>
        Action = 4
    End Enum

End Namespace
