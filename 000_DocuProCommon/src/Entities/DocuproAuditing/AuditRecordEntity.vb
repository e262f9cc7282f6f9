' Holds one change record: which database, table, key and field changed, the old and new values,
' and who changed it and when. The key and both values are strings, so any column type is kept as
' text.
Namespace DocuProCommon.Entities.DocuproAuditing

    ''' <summary>
    ''' A row of AuditRecords in the auditing database; AuditRecordEntityMap maps it.
    ''' </summary>
    Public Class AuditRecordEntity
        Public Property RecordId As Integer
        Public Property TypeId As Integer
        Public Property DatabaseName As String
        Public Property TableName As String
        Public Property PrimaryKey As String
        Public Property FieldName As String
        Public Property OldValue As String
        Public Property NewValue As String
        Public Property IdentifyingField As String
        Public Property UserName As String
        ''' <summary>
        ''' Not nullable, so an unset instance reads DateTime.MinValue.
        ''' </summary>
        Public Property UpdateDate As DateTime
    End Class

End Namespace
