Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters of the audit-trail report.
    ''' </summary>
    Public Class AuditResultsCriteria

        ''' <summary>
        ''' StartDate and EndDate are not nullable, so a date left unset holds Date's default value
        ''' rather than meaning no bound.
        ''' </summary>
        Public Property StartDate As Date

        Public Property EndDate As Date

        Public Property DatabaseName As String

        Public Property TableName As String

        Public Property UserName As String

        Public Property FieldName As String

        Public Property FieldValue As String

        Public Property IdentifyingFieldValue As String

        ''' <summary>
        ''' The three Include flags stay False unless a caller sets them.
        ''' </summary>
        Public Property IncludeInserts As Boolean

        Public Property IncludeUpdates As Boolean

        Public Property IncludeDeletes As Boolean

    End Class

End Namespace
