Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The rejection text of one document (by its sequence in the package) of a rejected package.
    ''' </summary>
    Public Class DocumentRejection

        Public Property DocumentSequence As Integer

        Public Property RejectedReason As String

    End Class

End Namespace
