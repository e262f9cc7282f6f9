Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Collateral table.
    ''' </summary>
    Public Class CollateralEntity

        Public Property CollateralId As Integer
        Public Property Year As String
        Public Property Make As String
        Public Property VIN As String
        Public Property Notes As String
        Public Property DocumentId As Integer?

    End Class

End Namespace
