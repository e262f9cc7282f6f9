Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of UserRights in the iDoc master database; UserRightEntityMap maps it.
    ''' </summary>
    Public Class UserRightEntity
        Public Property Id As Integer
    End Class

End Namespace
