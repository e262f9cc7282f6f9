Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the BookTypes table.
    ''' </summary>
    Public Class BookTypeEntity

        Public Property BookTypeId As Integer
        Public Property TypeName As String
        Public Property AutoNumberFormat As String
        Public Property CurrentBookName As String
        Public Property CurrentVolCertName As String
        Public Property AutoNumberLength As Integer?
        Public Property CurrentBookId As Integer?
        Public Property CurrentBookNumber As String
        Public Property MaxPagesPerBook As Integer?
        Public Property NextAvailablePage As Integer?
        Public Property IncrementBy As Integer?
        Public Property AutoBookEnabled As Boolean?
        Public Property AllowOverage As Boolean?
        Public Property AutoRoll As Boolean?
        Public Property AllowSpanMultipleBooks As Boolean
        Public Property RowVersion As Byte()

    End Class

End Namespace
