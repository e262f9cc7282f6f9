Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ePackageStatus table.
    ''' </summary>
    Public Class EPackageStatusEntity

        Public Property StatusId As Integer
        Public Property Status As String

    End Class

End Namespace
