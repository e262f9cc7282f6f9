Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A named set of fee items charged for an instrument in a department.
    ''' </summary>
    Public Class FeeStructure

        Public Property FeeStructureId As Integer

        Public Property Name As String

        Public Property IsActive As Boolean?

        Public Property RequirePagesInput As Boolean?

    End Class

End Namespace
