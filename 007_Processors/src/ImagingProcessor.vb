Imports Atalasoft.Imaging

''' <summary>
''' A processor for the ImagingProcessor processes
''' </summary>
Public Class ImagingProcessor

    Private Const TIF_OUTPUT_FORMAT As String = "tifflzw"

#Region "Constructors"
    ''' <summary>
    ''' Holds no state apart from the output format constant.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

End Class
