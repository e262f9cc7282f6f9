Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of Fields in the iDoc master database; FieldEntityMap maps it.
    ''' </summary>
    Public Class FieldEntity
        Public Property Id As Integer
        Public Property Name As String
        Public Property InternalKey As String
    End Class

End Namespace
