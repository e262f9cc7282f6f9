Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the GridViews table.
    ''' </summary>
    Public Class GridViewEntity

        Public Property GridViewId As Integer
        Public Property Name As String
        Public Property UserId As Integer
        Public Property GridViewTypeId As Integer
        Public Property ViewData As String

    End Class

End Namespace
