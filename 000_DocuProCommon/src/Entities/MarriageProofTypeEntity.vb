Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageProofTypes table.
    ''' </summary>
    Public Class MarriageProofTypeEntity

        Public Property ProofTypeId As Integer
        Public Property Proof As String
        Public Property Active As Boolean?

    End Class

End Namespace
