Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A revenue account by id and name.
    ''' </summary>
    Public Class AccountLite

        Public Property AccountId As Integer

        Public Property Name As String

    End Class

End Namespace
