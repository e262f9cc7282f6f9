Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of States in the iDoc master database; StateEntityMap maps it.
    ''' </summary>
    Public Class StateEntity
        Public Property StateId As Integer
        Public Property Abbreviation As String
        Public Property Name As String
        Public Property Active As Boolean
    End Class

End Namespace
