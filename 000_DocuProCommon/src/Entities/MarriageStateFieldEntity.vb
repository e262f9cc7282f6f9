Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageStateFields table.
    ''' </summary>
    Public Class MarriageStateFieldEntity

        Public Property MarriageStateID As Integer
        Public Property MarriageFieldID As Integer
        Public Property FieldLabel As String
        Public Property MarriageFieldTypeID As Integer?
        Public Property WarnProcess As Boolean?
        Public Property RequireProcess As Boolean?
        Public Property WarnRecord As Boolean?
        Public Property RequireRecord As Boolean?
        Public Property SortOrder As Integer?

    End Class

End Namespace
