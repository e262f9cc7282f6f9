Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the BookVault table.
    ''' </summary>
    Public Class BookVaultEntity

        Public Property BookVaultID As Integer
        Public Property Name As String
        Public Property Restricted As Boolean?
        Public Property ParentID As Integer?
        Public Property Active As Boolean?
        Public Property Removed As Boolean?

    End Class

End Namespace
