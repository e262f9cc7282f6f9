Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One fee of a fee structure: its formula and the revenue account it posts to.
    ''' </summary>
    Public Class FeeItem

        Public Property FeeItemId As Integer

        Public Property FeeStructureId As Integer?

        Public Property AccountId As Integer?

        Public Property Name As String

        Public Property Formula As String

        Public Property IsActive As Boolean

        Public Property LabelCode As String

        Public Property SeparateLineItem As Boolean

        Public Property IncludeInMortgageRegistrationReportTotals As Boolean?

    End Class

End Namespace
