Namespace DocuProCommon.DocumentAPI

    ''' <summary>
    ''' An instrument (document type) as the Document API lists it.
    ''' </summary>
    Public Class APIInstrument

        Public Property Name As String

        Public Property Code As String

    End Class

End Namespace
