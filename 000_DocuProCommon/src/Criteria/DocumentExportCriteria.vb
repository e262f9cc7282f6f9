Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Which documents an export takes, and which of their related rows.
    ''' </summary>
    Public Class DocumentExportCriteria

        ''' <summary>
        ''' Both id lists start empty, so they are never Nothing unless a caller replaces them.
        ''' </summary>
        Public Property DocumentIds As New List(Of Integer)
        Public Property DepartmentIds As New List(Of Integer)
        ''' <summary>
        ''' The record dates are nullable, while every Include flag and IsForNDRINExport is False
        ''' unless set.
        ''' </summary>
        Public Property StartRecordDate As Date?
        Public Property EndRecordDate As Date?
        Public Property IncludeParties As Boolean
        Public Property IncludeLegals As Boolean
        Public Property IncludeRelatedDocuments As Boolean
        Public Property IncludeRelatedDocumentImages As Boolean
        Public Property IncludePrivateImages As Boolean
        Public Property IncludeExtendedFields As Boolean
        Public Property IsForNDRINExport As Boolean

    End Class

End Namespace
