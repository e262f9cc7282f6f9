Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ExcludedOptionKeys table.
    ''' </summary>
    Public Class ExcludedOptionEntity

        Public Property ExcludedOptionId As Integer
        Public Property ExcludedOptionKey As String

    End Class

End Namespace
