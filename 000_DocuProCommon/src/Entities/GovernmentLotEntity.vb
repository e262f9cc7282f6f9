Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the GovernmentLots table.
    ''' </summary>
    Public Class GovernmentLotEntity

        Public Property GovernmentLotID As Integer
        Public Property Lot As String
        Public Property TownshipRangeSectionID As Integer?
        Public Property LegalCompare As String

    End Class

End Namespace
