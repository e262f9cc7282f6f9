Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the SyncItemTypes table.
    ''' </summary>
    Public Class SyncItemTypeEntity

        Public Property TypeID As Integer
        Public Property TypeName As String

    End Class

End Namespace
