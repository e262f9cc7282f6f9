Imports Microsoft.Practices.Prism.Events

Namespace DocuProCommon.Events

    ''' <summary>
    ''' Published as the book-vault export gets on.
    ''' </summary>
    Public Class BookVaultExportProgressChanged
        Inherits CompositePresentationEvent(Of Integer)

    End Class

End Namespace
