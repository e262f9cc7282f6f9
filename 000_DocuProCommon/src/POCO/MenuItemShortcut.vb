Imports DocuProCommon.Enums

Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A menu shortcut a user may use, with its shown text.
    ''' </summary>
    Public Class MenuItemShortcut

        Public Property DisplayText As String

        Public Property MenuItemID As MenuItems

        Public Property MenuItemTypeID As MenuItemTypes

        Public Property SecurityKey As String

    End Class

End Namespace
