Namespace DocuProCommon.POCO

    ''' <summary>
    ''' Record and return dates of a document with its department name.
    ''' </summary>
    Public Class DocumentDatesAndDepartment

        Public Property RecordDateTime As Date?
        Public Property ReturnedDate As Date?
        Public Property Department As String
        Public Property IsElectronic As Boolean?

    End Class

End Namespace
