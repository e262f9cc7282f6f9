Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A fee structure with its fee items.
    ''' </summary>
    Public Class FeeStructure

        Public Property FeeStructureId As Integer

        Public Property Name As String

        Public Property IsActive As Boolean?

        Public Property FeeItems As List(Of FeeItem) = New List(Of FeeItem)

        Public Property RequirePagesInput As Boolean?

    End Class

End Namespace
