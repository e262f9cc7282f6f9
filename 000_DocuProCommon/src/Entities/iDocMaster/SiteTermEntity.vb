Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of SiteTerms in the iDoc master database; SiteTermEntityMap maps it.
    ''' </summary>
    Public Class SiteTermEntity
        Public Property Id As Integer
        Public Property Type As Integer?
        Public Property CountyId As Integer?
        Public Property Terms As String
        Public Property EffectiveDate As DateTime?
    End Class

End Namespace
