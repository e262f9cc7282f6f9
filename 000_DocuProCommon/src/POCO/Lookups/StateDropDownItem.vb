Namespace DocuProCommon.POCO.Lookups

    ''' <summary>
    ''' One state of a drop-down list, with its abbreviation and name.
    ''' </summary>
    Public Class StateDropDownItem

        Public Property Abbreviation As String

        Public Property AbbreviationAndName As String

        Public Property AbbreviationAndNameCaps As String

        Public Property EntryText As String

        Public Property Name As String

        Public Property StateId As Integer

    End Class

End Namespace
