Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The main fields of one document, read for an extract.
    ''' </summary>
    Public Class DocumentExtract

        ''' <summary>
        ''' Holds a subset of DocumentExportResult's fields with the same names and types, without
        ''' that class's lists of images, parties, legals and other related records.
        ''' </summary>
        Public Property DocumentId As Integer
        Public Property DocumentNumber As String
        Public Property DepartmentName As String
        Public Property InstrumentName As String
        Public Property Book As String
        Public Property Page As String
        Public Property VolCert As String
        ''' <summary>
        ''' RecordDateTime, DocumentDate and Pages are nullable and stay Nothing when unset, while
        ''' Book, Page and VolCert are strings.
        ''' </summary>
        Public Property RecordDateTime As Date?
        Public Property DocumentDate As Date?
        Public Property Pages As Integer?
        Public Property Notes As String

    End Class

End Namespace
