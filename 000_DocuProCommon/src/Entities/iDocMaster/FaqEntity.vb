Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of FAQ in the iDoc master database; FaqEntityMap maps it.
    ''' </summary>
    Public Class FaqEntity
        Public Property Id As Integer
        Public Property Question As String
        Public Property Answer As String
        Public Property Sort As Integer?
    End Class

End Namespace
