Namespace DocuProCommon.Core.Factories

    ''' <summary>
    ''' The outcome of sending one export file: whether it arrived, a message and the errors met.
    ''' </summary>
    Public MustInherit Class AExportResult

        Public Property Successful As Boolean

        Public Property Message As String

        Public Property ErrorMessages As IEnumerable(Of String) = New List(Of String)

    End Class

End Namespace
