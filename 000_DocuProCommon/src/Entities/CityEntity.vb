Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Cities table.
    ''' </summary>
    Public Class CityEntity

        Public Property CityId As Integer
        Public Property CityName As String

        Public Overridable Property Subdivisions As ICollection(Of SubdivisionEntity) = New List(Of SubdivisionEntity)

    End Class

End Namespace
