Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of Keys in the iDoc county database; KeyEntityMap maps it.
    ''' </summary>
    Public Class KeyEntity
        Public Property KeyId As String
        Public Property KeyName As String
        Public Property Description As String
    End Class

End Namespace
