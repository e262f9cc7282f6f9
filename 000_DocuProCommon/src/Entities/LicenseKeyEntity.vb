Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the LicenseKeys table.
    ''' </summary>
    Public Class LicenseKeyEntity

        Public Property KeyId As Integer
        Public Property Key As String
        Public Property ModuleKey As String

    End Class

End Namespace
