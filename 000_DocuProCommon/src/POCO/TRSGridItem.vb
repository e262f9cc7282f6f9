Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A township/range/section row of the TRS grid, with the number of its government lots.
    ''' </summary>
    Public Class TRSGridItem

        Public Property TRSId As Integer

        Public Property Township As String

        Public Property TownshipDirection As String

        Public Property TownshipFraction As String

        Public Property Range As String

        Public Property RangeDirection As String

        Public Property RangeFraction As String

        Public Property Section As String

        Public Property SectionTemplateId As String

        Public Property GovernmentLotCount As Integer

    End Class

End Namespace
