Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TorrensMemorials table.
    ''' </summary>
    Public Class TorrensMemorialEntity

        Public Property MemorialId As Integer
        ''' <summary>
        ''' CertificateId and DocumentId are non-nullable, so a memorial always carries both, at 0
        ''' if unset, while DocumentNumber is a separate String.
        ''' </summary>
        Public Property CertificateId As Integer
        Public Property DocumentId As Integer
        Public Property DocumentNumber As String
        Public Property InstrumentType As String
        Public Property RecordDateTime As DateTime?
        Public Property DocumentDate As DateTime?
        Public Property Consideration As Decimal?
        Public Property RunningFavor As String
        Public Property Signature As String
        ''' <summary>
        ''' SortOrder is Integer?, so rows with Nothing have no order value and must be handled
        ''' apart when sorting.
        ''' </summary>
        Public Property SortOrder As Integer?
        Public Property Notes As String

    End Class

End Namespace
