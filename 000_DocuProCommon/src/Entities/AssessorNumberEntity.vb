Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the AssessorNumbers table.
    ''' </summary>
    Public Class AssessorNumberEntity

        Public Property AssessorId As Integer
        Public Property AssessorNumber1 As String
        Public Property DocumentId As Integer?
        Public Property FromReceipt As Boolean?
        Public Property Sort As Integer

    End Class

End Namespace
