Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the UserPrints table.
    ''' </summary>
    Public Class UserPrintEntity

        Public Property UserPrintId As Integer
        Public Property UserId As Integer
        Public Property DocumentId As Integer
        Public Property Page As Integer
        Public Property DateStamp As DateTime
        Public Property WorkStation As String

    End Class

End Namespace
