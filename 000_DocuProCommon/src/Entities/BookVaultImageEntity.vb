Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the BookVaultImages table.
    ''' </summary>
    Public Class BookVaultImageEntity

        Public Property BookVaultImagesID As Integer
        Public Property RelativePath As String
        Public Property FileName As String
        Public Property PageNumber As Integer?
        Public Property CreatedDocumentID As Integer?
        Public Property BookVaultID As Integer?

    End Class

End Namespace
