Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MenuItems table.
    ''' </summary>
    Public Class MenuItemEntity

        Public Property MenuItemID As Integer
        Public Property MenuItemTypeID As Integer
        Public Property DisplayText As String
        Public Property SecurityKey As String
        Public Property LinkURL As String
        Public Property LookupDisplayText As String
        Public Property OfficeState As String
        Public Property ModuleKey As String

    End Class

End Namespace
