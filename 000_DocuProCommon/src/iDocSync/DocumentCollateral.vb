Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' A collateral item of a document in the iDoc export.
    ''' </summary>
    Public Class DocumentCollateral

        Public Property CollateralId As Integer

        Public Property DocumentId As Integer

        Public Property Make As String

        Public Property Notes As String

        Public Property Year As String

        Public Property VIN As String

    End Class

End Namespace
