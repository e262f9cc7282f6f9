Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of Activities in the iDoc county database; ActivityEntityMap maps it.
    ''' </summary>
    Public Class ActivityEntity
        Public Property ActivityId As Integer
        Public Property SessionId As Integer
        Public Property Type As Integer
        Public Property PrintedOn As DateTime?
        Public Property DocNumber As String
    End Class

End Namespace
