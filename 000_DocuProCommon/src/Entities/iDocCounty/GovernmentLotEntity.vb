Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of GovernmentLots in the iDoc county database; GovernmentLotEntityMap maps it.
    ''' </summary>
    Public Class GovernmentLotEntity
        Public Property Id As Integer
        Public Property Township As String
        Public Property Range As String
        Public Property Section As String
        Public Property Lot As String
        Public Property LegalCompare As Long?
    End Class

End Namespace
