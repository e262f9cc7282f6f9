Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filter for the assessor numbers of documents.
    ''' </summary>
    Public Class AssessorNumberCriteria

        Public Property DocumentIDFilters As New List(Of Integer)
        Public Property FilterOutBlankAssessorNumber1Records As Boolean
        Public Property IncludeDuplicates As Boolean

    End Class

End Namespace
