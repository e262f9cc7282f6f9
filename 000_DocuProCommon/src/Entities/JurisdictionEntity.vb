Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Jurisdictions table.
    ''' </summary>
    Public Class JurisdictionEntity

        Public Property JurisdictionId As Integer
        Public Property JurisdictionName As String
        Public Property JurisdictionCode As String

    End Class

End Namespace
