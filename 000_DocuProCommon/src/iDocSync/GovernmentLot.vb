Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' A government lot of a section in the iDoc export, with the township and range format the export uses.
    ''' </summary>
    Public Class GovernmentLot

        ''' <summary>
        ''' For the XML serializer of the export (gov_lots.xml).
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(township As String, townshipDirection As String, range As String, rangeDirection As String, section As String, lot As String, legalCompare As String,
                       townshipLength As Integer, usePrefix As Boolean, useSuffix As Boolean, rangeLength As Integer)
            Me.Township = township
            Me.TownshipDirection = townshipDirection
            Me.Range = range
            Me.RangeDirection = rangeDirection
            Me.Section = section
            Me.Lot = lot
            Me.LegalCompare = legalCompare
            Me.TownshipLength = townshipLength
            Me.UsePrefix = usePrefix
            Me.UseSuffix = useSuffix
            Me.RangeLength = rangeLength
        End Sub

        Public Property Township As String

        Public Property TownshipDirection As String

        Public Property Range As String

        Public Property RangeDirection As String

        Public Property Section As String

        Public Property Lot As String

        Public Property LegalCompare As String

        Public Property TownshipLength As Integer

        Public Property UsePrefix As Boolean

        Public Property UseSuffix As Boolean

        Public Property RangeLength As Integer

    End Class

End Namespace
