Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of AssessorNumbers in the iDoc county database; AssessorNumberEntityMap maps it.
    ''' </summary>
    Public Class AssessorNumberEntity
        Public Property AssessorId As Integer
        Public Property DocumentId As Integer?
        Public Property AssessorNumber As String
    End Class

End Namespace
