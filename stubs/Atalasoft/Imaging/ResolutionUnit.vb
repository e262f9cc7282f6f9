' Stand-in for the imaging SDK's ResolutionUnit (Atalasoft.Imaging).
Namespace Atalasoft.Imaging

    ''' <summary>
    ''' The unit of a resolution.
    ''' </summary>
    Public Enum ResolutionUnit
        DotsPerInch = 0
        DotsPerCentimeter = 1
    End Enum

End Namespace
