Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the States table.
    ''' </summary>
    Public Class StateEntity

        Public Property StateID As Integer
        Public Property Abbreviation As String
        Public Property Name As String
        Public Property Entry As String

    End Class

End Namespace
