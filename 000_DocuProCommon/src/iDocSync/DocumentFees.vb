Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The total fees charged for a document in the iDoc export.
    ''' </summary>
    Public Class DocumentFees

        Public Property DocumentId As Integer

        Public Property Total As Decimal

    End Class

End Namespace
