Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Which documents a resync re-stamps.
    ''' </summary>
    Public Class DocumentResyncCriteria

        ''' <summary>
        ''' Both recorded dates are nullable, so an unset bound is Nothing rather than a default
        ''' date.
        ''' </summary>
        Public Property StartDateRecorded As Date?
        Public Property EndDateRecorded As Date?
        Public Property StartDocumentNumber As String
        Public Property EndDocumentNumber As String
        ''' <summary>
        ''' DepartmentIds starts as an empty list rather than Nothing.
        ''' </summary>
        Public Property DepartmentIds As New List(Of Integer)
        Public Property Book As String
        Public Property InstrumentId As Integer?
        Public Property CountOnly As Boolean
        Public Property IncludeImages As Boolean

    End Class

End Namespace
