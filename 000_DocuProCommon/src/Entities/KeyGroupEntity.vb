Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the KeyGroups table.
    ''' </summary>
    Public Class KeyGroupEntity

        Public Property KeyGroupId As Integer
        Public Property GroupName As String

    End Class

End Namespace
