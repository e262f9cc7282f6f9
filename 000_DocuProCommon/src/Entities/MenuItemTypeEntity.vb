Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MenuItemTypes table.
    ''' </summary>
    Public Class MenuItemTypeEntity

        Public Property MenuItemTypeID As Integer
        Public Property Description As String

    End Class

End Namespace
