' Links one document to one instrument with its book, page and VolCert text; IsPrimary is a plain
' Boolean, so it reads False until set.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the DocInstruments table.
    ''' </summary>
    Public Class DocumentInstrumentEntity

        Public Property DocumentInstrumentId As Integer
        Public Property DocumentId As Integer?
        Public Property InstrumentId As Integer?
        Public Property IsPrimary As Boolean
        Public Property Book As String
        Public Property Page As String
        Public Property VolCert As String

        Public Overridable Property InstrumentEntity As InstrumentEntity

    End Class

End Namespace
