Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A value a fee formula reads (e.g. [pages]), as its maintenance screen shows it.
    ''' </summary>
    Public Class FeeInput

        Public Property FeeInputId As Integer

        Public Property Code As String

        Public Property Name As String

        Public Property Type As String

        Public Property InternalType As String

        Public Property LookupGroup As String

        Public Property PRIAName As String

        Public Property SortOrder As Integer?

        Public Property MaxLength As Integer?

        Public Property CustomFieldId As Integer?

    End Class

End Namespace
