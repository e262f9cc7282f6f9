Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Departments table.
    ''' </summary>
    Public Class DepartmentEntity

        Public Property DepartmentId As Integer
        Public Property DepartmentName As String
        Public Property DocumentNumberPrefix As String
        Public Property DocumentNumberFormat As String
        Public Property DocumentNumberMask As String
        Public Property DepartmentCode As String
        Public Property OfficeName As String
        Public Property UseAutoNumber As Boolean?
        Public Property DocumentNumberLength As Integer?
        Public Property NextAvailableNumber As Integer?
        Public Property IsActive As Boolean?
        Public Property ExportToNDRIN As Boolean?
        Public Property ExportToiDoc As Boolean?
        Public Property UseAutoNumberDirectIndex As Boolean?
        Public Property ShowValidatedDate As Boolean?
        Public Property ShowValidatedTodayOnSearch As Boolean?
        Public Property ShowOtherValidatedDateOnSearch As Boolean?
        Public Property DateValidatedOnSearch As DateTime?
        Public Property PriaTranslationValue As String
        Public Property ResetNextAvailableDocumentNumberYearly As Boolean?

    End Class

End Namespace
