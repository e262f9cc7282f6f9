Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' The parcel numbers of a PT55 form: the text that fits the field and the parcels left for the attachment.
    ''' </summary>
    Public Class PT55ParcelResult

        Public Property MainParcelString As String

        Public Property AdditionalParcels As New List(Of DocuProCommon.POCO.AssessorNumber)

    End Class

End Namespace
