Namespace DocuProCommon.POCO.DataIntegrationWizard

    ''' <summary>
    ''' A document's pages that came without one of their previous pages.
    ''' </summary>
    Public Class NonSequentialPagesListing

        Public Property DocumentNumber As String

        Public Property NonSequentialPages As New List(Of Integer)

        Public Property DocumentCreated As Boolean

    End Class

End Namespace
