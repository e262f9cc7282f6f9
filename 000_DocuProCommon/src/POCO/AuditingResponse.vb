Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The audit records a purge would remove.
    ''' </summary>
    Public Class AuditingResponse

        Public Property AuditRecords As List(Of DocuProCommon.Entities.DocuproAuditing.AuditRecordEntity)

    End Class

End Namespace
