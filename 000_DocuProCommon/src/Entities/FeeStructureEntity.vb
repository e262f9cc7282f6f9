' Holds a named fee structure with its fee items.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the FeeStructures table.
    ''' </summary>
    Public Class FeeStructureEntity

        Public Property FeeStructureID As Integer
        Public Property Name As String
        Public Property Active As Boolean?
        Public Property RequirePagesInput As Boolean?

        ''' <summary>
        ''' Starts as an empty list for each instance, so items can be added to a new structure
        ''' without a null check.
        ''' </summary>
        Public Overridable Property FeeItems As ICollection(Of FeeItemEntity) = New List(Of FeeItemEntity)

    End Class

End Namespace
