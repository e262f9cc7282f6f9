Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The government lots of the county's sections in the iDoc export.
    ''' </summary>
    Public Class GovernmentLots

        Public Property Lots As List(Of GovernmentLot) = New List(Of GovernmentLot)

    End Class

End Namespace
