Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One exported document: its own fields and those of its primary instrument, department and book type.
    ''' </summary>
    Public Class DocumentExportResult

        Public Property DocumentId As Integer
        Public Property DocumentNumber As String
        Public Property DocumentNumberPadded As String
        Public Property Pages As Integer?
        Public Property CreateDateTime As Date?
        Public Property Book As String
        Public Property Page As String
        Public Property VolCert As String
        Public Property InstrumentId As Integer?
        Public Property InstrumentName As String
        Public Property IsRestricted As Boolean
        Public Property RecordDateTime As Date?
        Public Property DocumentDate As Date?
        Public Property ReturnTo As String
        Public Property ReturnAddressLine1 As String
        Public Property ReturnAddressLine2 As String
        Public Property ReturnCity As String
        Public Property ReturnState As String
        Public Property ReturnZip As String
        Public Property DateReturned As Date?
        Public Property ValidatedDate As Date?
        Public Property Notes As String
        Public Property UCCDescription As String
        Public Property FileNumber As String
        Public Property ReleasedBy As String
        Public Property BookTypeName As String
        Public Property DepartmentName As String
        Public Property FieldGroupID As Integer?

    End Class

End Namespace
