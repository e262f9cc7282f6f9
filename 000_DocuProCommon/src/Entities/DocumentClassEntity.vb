Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the DocClasses table.
    ''' </summary>
    Public Class DocumentClassEntity

        Public Property DocumentClassId As Integer
        Public Property DocumentId As Integer?
        Public Property ClassId As Integer?

    End Class

End Namespace
