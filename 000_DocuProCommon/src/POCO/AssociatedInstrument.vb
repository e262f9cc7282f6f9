Namespace DocuProCommon.POCO

    ''' <summary>
    ''' An instrument (document type) and the id of the book type or field group it is associated with.
    ''' </summary>
    Public Class AssociatedInstrument

        Public Property InstrumentID As Integer

        Public Property InstrumentName As String

        Public Property AssociatedObjectId As Integer?

    End Class

End Namespace
