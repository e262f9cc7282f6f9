Namespace DocuProCommon.POCO

    ''' <summary>
    ''' An assessor (parcel) number.
    ''' </summary>
    Public Class AssessorNumber

        Public Property AssessorId As Integer
        Public Property DocumentId As Integer
        Public Property Number As String

    End Class

End Namespace
