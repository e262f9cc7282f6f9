Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageCeremonyType table.
    ''' </summary>
    Public Class MarriageCeremonyTypeEntity

        Public Property Id As Integer
        Public Property Name As String
        Public Property Active As Boolean?
        Public Property Sort As Integer?

    End Class

End Namespace
