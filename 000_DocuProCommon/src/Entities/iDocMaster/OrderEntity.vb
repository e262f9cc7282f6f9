Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of Orders in the iDoc master database; OrderEntityMap maps it.
    ''' </summary>
    Public Class OrderEntity
        Public Property Id As Integer
        Public Property BatchNumber As String
        Public Property PaidOn As DateTime?
        Public Property CardLast4 As String
    End Class

End Namespace
