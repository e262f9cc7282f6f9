Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the SubdivisionAliases table.
    ''' </summary>
    Public Class SubdivisionAliasEntity

        Public Property AliasId As Integer
        Public Property SubdivisionId As Integer
        Public Property AliasText As String

    End Class

End Namespace
