Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The first and last dates of the stored audit records.
    ''' </summary>
    Public Class AuditResultsRange

        Public Property BeginDate As Date

        Public Property EndDate As Date

    End Class

End Namespace
