Namespace DocuProCommon.POCO

    ''' <summary>
    ''' An assessor (parcel) number.
    ''' </summary>
    Public Class AssessorNumber

        Public Property Number As String

    End Class

End Namespace
