Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkflowSteps table.
    ''' </summary>
    Public Class WorkflowStepEntity

        Public Property Id As Integer
        Public Property Name As String
        Public Property Instance As String
        Public Property Description As String
        Public Property Active As Boolean?
        Public Property Sort As Integer?
        ''' <summary>
        ''' IsUserDefined is the only plain Boolean and defaults to False, while Active is Boolean?
        ''' and Sort is Integer?, so both of those can be Nothing.
        ''' </summary>
        Public Property IsUserDefined As Boolean

    End Class

End Namespace
