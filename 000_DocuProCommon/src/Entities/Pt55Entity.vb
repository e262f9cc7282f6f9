Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the PT55 table.
    ''' </summary>
    Public Class Pt55Entity

        Public Property Pt55Id As Integer
        Public Property DocId As Integer?
        Public Property SeqNumber As String
        Public Property ParcelNo As String

    End Class

End Namespace
