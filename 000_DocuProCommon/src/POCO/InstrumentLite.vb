Namespace DocuProCommon.POCO

    ''' <summary>
    ''' An instrument by id and name.
    ''' </summary>
    Public Class InstrumentLite

        Public Property InstrumentId As Integer

        Public Property InstrumentName As String

    End Class

End Namespace
