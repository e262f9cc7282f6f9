Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of APIUsers in the iDoc master database; ApiUserEntityMap maps it.
    ''' </summary>
    Public Class APIUserEntity
        Public Property Id As Integer
        Public Property Entity As String
        Public Property Username As String
        Public Property Password As String
        Public Property SearchApi As Boolean
    End Class

End Namespace
