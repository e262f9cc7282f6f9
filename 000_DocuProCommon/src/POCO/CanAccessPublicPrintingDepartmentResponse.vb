Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The public-printing department and whether a user may use it.
    ''' </summary>
    Public Class CanAccessPublicPrintingDepartmentResponse

        Public Property PublicPrintingDepartmentId As Long

        Public Property CanAccessPublicPrintingDepartment As Boolean

        Public Property PublicPrintingDepartmentName As String

    End Class

End Namespace
