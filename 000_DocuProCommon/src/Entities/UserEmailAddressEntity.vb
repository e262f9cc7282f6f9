Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the UserEmailAddresses table.
    ''' </summary>
    Public Class UserEmailAddressEntity

        Public Property UserID As Integer
        Public Property EmailAddress As String
        Public Property LastUsedDateTime As DateTime?

    End Class

End Namespace
