Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' What a data integration wizard run is told: whether it only validates, and the titles and connection text its reports show.
    ''' </summary>
    Public Class DataIntegrationWizardDataArgs

        Public Property IsValidating As Boolean

        Public Property BaseTitle As String

        Public Property SecondaryTitle As String

        Public Property ConnectionText As String

    End Class

End Namespace
