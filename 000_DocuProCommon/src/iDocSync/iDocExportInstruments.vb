Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The instruments in the iDoc export.
    ''' </summary>
    Public Class iDocExportInstruments

        Public Property Instruments As List(Of iDocExportInstrument) = New List(Of iDocExportInstrument)

    End Class

End Namespace
