Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' An instrument in the iDoc export.
    ''' </summary>
    Public Class iDocExportInstrument

        Public Property Id As Integer

        Public Property Name As String

    End Class

End Namespace
