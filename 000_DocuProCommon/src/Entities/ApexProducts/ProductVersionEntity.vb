Namespace DocuProCommon.Entities.ApexProducts

    ''' <summary>
    ''' A row of ProductVersions in the products and customers database; ProductVersionEntityMap maps it.
    ''' </summary>
    Public Class ProductVersionEntity
        Public Property Id As Integer
        Public Property ProductId As Integer
        Public Property Version As String
        Public Property VersionNumber As Integer?
        Public Property Released As DateTime?
        Public Property PackagePath As String
        Public Property MinimumDocuproVersionId As Integer?
    End Class

End Namespace
