Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TorrensTransfers table.
    ''' </summary>
    Public Class TorrensTransferEntity

        Public Property TransferId As Integer
        ''' <summary>
        ''' TransferFromId and TransferToId are both nullable Integers, and the from side also has a
        ''' string certificate number, book and page, so a source can be given without an id.
        ''' </summary>
        Public Property TransferFromId As Integer?
        Public Property TransferToId As Integer?
        Public Property TransferredFromCertificateNumber As String
        Public Property TransferDate As DateTime?
        Public Property TransferredFromBook As String
        Public Property TransferredFromPage As String

    End Class

End Namespace
