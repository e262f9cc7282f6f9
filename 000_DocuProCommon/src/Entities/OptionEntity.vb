Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Options table.
    ''' </summary>
    Public Class OptionEntity

        Public Property OptionId As Integer
        Public Property Workstation As String
        Public Property OptionKey As String
        Public Property DepartmentId As Integer?
        Public Property UserId As Integer?
        Public Property OptionValue As String

    End Class

End Namespace
