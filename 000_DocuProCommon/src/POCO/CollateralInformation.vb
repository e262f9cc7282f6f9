Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The collateral (vehicle) details of a document.
    ''' </summary>
    Public Class CollateralInformation

        Public Property DocumentId As Integer

        Public Property Year As String

        Public Property Make As String

        Public Property VIN As String

        Public Property Notes As String

    End Class

End Namespace
