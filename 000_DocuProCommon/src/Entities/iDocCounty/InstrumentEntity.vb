Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of Instruments in the iDoc county database; InstrumentEntityMap maps it.
    ''' </summary>
    Public Class InstrumentEntity
        Public Property Id As Integer
        Public Property Name As String
        Public Property Group As String
    End Class

End Namespace
