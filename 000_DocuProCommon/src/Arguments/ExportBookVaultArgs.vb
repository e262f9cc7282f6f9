Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' What a book-vault export takes: which vaults, where to, and whether to zip them.
    ''' </summary>
    Public Class ExportBookVaultArgs

        Public Property BookVaultId As Integer?

        Public Property CreateZip As Boolean

        Public Property ExportPath As String

        Public Property IncludeInactive As Boolean

        Public Property IncludeRestricted As Boolean

    End Class

End Namespace
