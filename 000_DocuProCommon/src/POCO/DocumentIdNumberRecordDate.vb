Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A document id with its number and record date.
    ''' </summary>
    Public Class DocumentIdNumberRecordDate

        Public Property DocumentID As Integer
        Public Property DocumentNumber As String
        Public Property RecordDate As Date?

    End Class

End Namespace
