Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ePackageXML table.
    ''' </summary>
    Public Class EPackageXmlEntity

        Public Property Id As Integer
        Public Property EPackageId As Integer
        Public Property FullXml As String

    End Class

End Namespace
