Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One assessor (parcel) number of a document.
    ''' </summary>
    Public Class AssessorNumber

        Public Property AssessorId As Integer
        Public Property DocumentId As Integer
        Public Property Number As String

    End Class

End Namespace
