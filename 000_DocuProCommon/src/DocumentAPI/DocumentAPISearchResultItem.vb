Namespace DocuProCommon.DocumentAPI

    ''' <summary>
    ''' One document a Document API search found, before it becomes a documentSet document.
    ''' </summary>
    Public Class DocumentAPISearchResultItem

        Public Property DocumentId As Integer
        Public Property DocumentNumber As String
        Public Property DepartmentId As Integer?
        Public Property RecordedDate As Date?
        Public Property DocumentDate As Date?
        Public Property CreateDate As Date
        Public Property LastModifiedDate As Date?
        Public Property Consideration As String
        Public Property Notes As String
        Public Property ReturnAddressLine1 As String
        Public Property NumberOfPages As Integer
        Public Property ReceiptId As Integer
        Public Property InstrumentCode As String
        Public Property IsValidated As Boolean
        Public Property IsRestricted As Boolean

    End Class

End Namespace
