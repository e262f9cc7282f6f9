Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A fee item of a fee structure with its formula.
    ''' </summary>
    Public Class FeeItem

        Public Property FeeItemId As Integer

        Public Property FeeStructureId As Integer?

        Public Property Name As String

        Public Property Formula As String

        Public Property IsActive As Boolean

    End Class

End Namespace
