Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TRS table.
    ''' </summary>
    Public Class TownshipRangeSectionEntity

        Public Property TownshipRangeSectionID As Integer
        ''' <summary>
        ''' Township, Range and Section, with their direction and fraction parts, are all strings,
        ''' so numeric order or range checks need parsing; SectionTemplateID is nullable.
        ''' </summary>
        Public Property Township As String
        Public Property TownshipDirection As String
        Public Property TownshipFraction As String
        Public Property Range As String
        Public Property RangeDirection As String
        Public Property RangeFraction As String
        Public Property Section As String
        Public Property SectionTemplateID As Integer?

    End Class

End Namespace
