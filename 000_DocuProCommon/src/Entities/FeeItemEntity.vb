' Holds one fee line of a fee structure with its account, name, formula text and flags.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the FeeItems table.
    ''' </summary>
    Public Class FeeItemEntity

        Public Property FeeItemId As Integer
        Public Property FeeStructureId As Integer?
        Public Property AccountId As Integer?
        Public Property Name As String
        ''' <summary>
        ''' Kept as text only; nothing in this class evaluates it.
        ''' </summary>
        Public Property Formula As String
        Public Property Active As Boolean
        Public Property LabelCode As String
        Public Property SeparateLineItem As Boolean
        Public Property MortgageRegReport As Boolean?

    End Class

End Namespace
