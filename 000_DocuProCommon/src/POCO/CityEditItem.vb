Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A city as its edit grid shows it: the id, the name and the name it was loaded with.
    ''' </summary>
    Public Class CityEditItem

        Public Property CityId As Integer

        Public Property Name As String

        Public Property OriginalName As String

    End Class

End Namespace
