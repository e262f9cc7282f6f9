Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the BusinessRegistrationOwners table.
    ''' </summary>
    Public Class BusinessRegistrationOwnerEntity

        Public Property BusinessRegistrationOwnerID As Integer
        Public Property OwnerFirstName As String
        Public Property OwnerLastName As String
        Public Property OwnerAddress As String
        Public Property OwnerCity As String
        Public Property OwnerState As String
        Public Property OwnerZip As String
        Public Property OwnerPhone As String
        Public Property BusinessRegistrationID As Integer?
        Public Property Sort As Integer?

    End Class

End Namespace
