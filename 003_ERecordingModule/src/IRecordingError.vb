' Describes one recording error or rejection: its message, rejection reason, captured exception,
' sort order, and rejection, selection and active flags.
Imports ERecordingModule.Domain

Public Interface IRecordingError
    Property Id As Integer
    Property Message As String
    ''' <summary>
    ''' This index is nullable, so an error need not point at a particular PRIA document.
    ''' </summary>
    Property PRIADocumentIndex As Nullable(Of Integer)
    Property RejectionReasonId As Integer

    Property Exception As Exception

    Property IsRejection As Boolean
    Property IsSelected As Boolean
    Property IsActive As Boolean
    Property SortOrder As Integer

End Interface
