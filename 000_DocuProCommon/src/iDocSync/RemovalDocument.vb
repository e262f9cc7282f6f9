Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' A document the iDoc site is to remove.
    ''' </summary>
    Public Class RemovalDocument

        Public Property DocumentNumber As String

    End Class

End Namespace
