Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ReturnValidationBatches table.
    ''' </summary>
    Public Class ReturnValidationBatchEntity

        Public Property BatchId As Integer
        Public Property NewValidationDate As DateTime?
        Public Property NewReturnDate As DateTime?
        Public Property Username As String
        Public Property CriteriaBeginDocumentNumber As String
        Public Property CriteriaEndDocumentNumber As String
        ''' <summary>
        ''' The record date-time criteria are kept as strings, not DateTime, so any parsing or
        ''' format check falls to the code that reads them.
        ''' </summary>
        Public Property CriteriaBeginRecordDateTime As String
        Public Property CriteriaEndRecordDateTime As String
        Public Property CriteriaDepartment As String
        Public Property CriteriaBook As String
        Public Property CriteriaStartPage As String
        Public Property CriteriaEndPage As String
        Public Property CriteriaVolCert As String
        Public Property Timestamp As DateTime

        ''' <summary>
        ''' Initialized to an empty List, so a new batch never starts with a Nothing collection and
        ''' documents can be added straight away; being Overridable, a subclass may replace it.
        ''' </summary>
        Public Overridable Property BatchDocuments As ICollection(Of ReturnValidationBatchDocumentEntity) = New List(Of ReturnValidationBatchDocumentEntity)

    End Class

End Namespace
