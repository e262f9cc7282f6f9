Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the AutoIndexPromptTypes table.
    ''' </summary>
    Public Class AutoIndexPromptTypeEntity

        Public Property PromptTypeID As Integer
        Public Property Prompt As String
        Public Property DialogForm As String
        Public Property Title As String
        Public Property AlertControl As String

    End Class

End Namespace
