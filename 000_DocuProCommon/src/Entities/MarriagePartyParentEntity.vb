Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriagePartyParents table.
    ''' </summary>
    Public Class MarriagePartyParentEntity

        Public Property ParentId As Integer
        Public Property PartyId As Integer
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property FullName As String
        Public Property City As String
        Public Property State As Integer?
        Public Property Pob As Integer?
        Public Property Type As Integer
        Public Property Location As String
        Public Property Address As String
        Public Property Zip As String
        Public Property MaidenName As String

    End Class

End Namespace
