Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of DocClasses in the iDoc county database; DocClasseEntityMap maps it.
    ''' </summary>
    Public Class DocumentClassEntity
        Public Property DocClassId As Integer
        Public Property DocumentId As Integer?
        Public Property ClassName As String
    End Class

End Namespace
