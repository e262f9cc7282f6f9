Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the AutoIndexFieldEntries table.
    ''' </summary>
    Public Class AutoIndexFieldEntryEntity

        Public Property FieldEntryID As Integer
        Public Property FieldName As String
        Public Property DocumentID As Integer?
        Public Property Confidence As Integer?
        Public Property ItemID As Integer?

    End Class

End Namespace
