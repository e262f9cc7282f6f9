Namespace DocuProCommon.POCO.Lookups

    ''' <summary>
    ''' An e-mail address a user can send to: a customer's, or one the user entered before.
    ''' </summary>
    Public Class CustomerLookup

        Public Property EmailAddress As String

        Public Property LastUsedDate As DateTime?

        Public Property Name As String

    End Class

End Namespace
