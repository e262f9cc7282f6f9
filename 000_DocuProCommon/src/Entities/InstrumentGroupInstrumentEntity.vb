Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the InstrumentGroupInstruments table.
    ''' </summary>
    Public Class InstrumentGroupInstrumentEntity

        Public Property InstrumentGroupInstrumentId As Integer
        Public Property InstrumentGroupId As Integer?
        Public Property InstrumentId As Integer?

    End Class

End Namespace
