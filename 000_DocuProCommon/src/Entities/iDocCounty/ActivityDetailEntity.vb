Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of ActivityDetails in the iDoc county database; ActivityDetailEntityMap maps it.
    ''' </summary>
    Public Class ActivityDetailEntity
        Public Property ActivityDetailId As Integer
        Public Property ActivityId As Integer
        Public Property PageNumber As Integer?
        Public Property PrintType As Integer
        Public Property Details As String
    End Class

End Namespace
