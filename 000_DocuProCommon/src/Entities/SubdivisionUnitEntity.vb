Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the SubdivisionUnits table.
    ''' </summary>
    Public Class SubdivisionUnitEntity

        Public Property SubdivisionUnitId As Integer
        Public Property SubdivisionId As Integer?
        Public Property Unit As String

    End Class

End Namespace
