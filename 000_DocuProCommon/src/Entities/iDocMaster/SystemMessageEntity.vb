Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of SystemMessages in the iDoc master database; SystemMessageEntityMap maps it.
    ''' </summary>
    Public Class SystemMessageEntity
        Public Property Id As Integer
    End Class

End Namespace
