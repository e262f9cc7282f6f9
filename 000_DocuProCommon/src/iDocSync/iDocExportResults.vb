Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The outcome of an iDoc export or sync run: the errors it met.
    ''' </summary>
    Public Class iDocExportResults

        Public Property Errors As List(Of String) = New List(Of String)

    End Class

End Namespace
