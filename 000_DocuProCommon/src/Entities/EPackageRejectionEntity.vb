Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ePackageRejections table.
    ''' </summary>
    Public Class EPackageRejectionEntity

        Public Property Id As Integer
        Public Property EPackageId As Integer
        Public Property DocumentSequence As Integer?
        Public Property ERejectionReasonId As Integer
        Public Property ERejectionText As String

    End Class

End Namespace
