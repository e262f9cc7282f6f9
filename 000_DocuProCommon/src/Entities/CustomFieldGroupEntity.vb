Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the CustomFieldGroups table.
    ''' </summary>
    Public Class CustomFieldGroupEntity

        Public Property FieldGroupID As Integer
        Public Property GroupName As String
        Public Property TabName As String

    End Class

End Namespace
