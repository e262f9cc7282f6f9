Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Sources table.
    ''' </summary>
    Public Class SourceEntity

        Public Property SourceID As Integer
        Public Property SourceName As String
        Public Property DefaultReturnTypeID As Integer?

    End Class

End Namespace
