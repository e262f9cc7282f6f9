Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' An image to send to a county's iDoc web site, with its file as Base64 text.
    ''' </summary>
    Public Class ImageArgs

        Public Property Image As Entities.ImageEntity

        Public Property DocumentNumber As String

        Public Property CountyKey As String

        Public Property DepartmentName As String

        Public Property ImageAsBase64String As String

    End Class

End Namespace
