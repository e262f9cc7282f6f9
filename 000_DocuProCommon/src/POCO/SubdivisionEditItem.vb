Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A subdivision as its edit screen shows it.
    ''' </summary>
    Public Class SubdivisionEditItem

        Public Property SubdivisionID As Integer

        Public Property Name As String

        Public Property Code As String

        Public Property Condo As Boolean?

        Public Property Notes As String

        Public Property JurisdictionId As Integer?

        Public Property Township As String

        Public Property Range As String

        Public Property Section As String

        Public Property CityId As Integer?

    End Class

End Namespace
