' Stand-in for the imaging SDK's Dpi (Atalasoft.Imaging).
Namespace Atalasoft.Imaging

    ''' <summary>
    ''' An image's horizontal and vertical resolution.
    ''' </summary>
    Public Structure Dpi

        Public Sub New(x As Double, y As Double, units As ResolutionUnit)
            Me.X = x
            Me.Y = y
            Me.Units = units
        End Sub

        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Units As ResolutionUnit

    End Structure

End Namespace
