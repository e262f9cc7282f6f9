Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ConcealedPistolLicenses table.
    ''' </summary>
    Public Class ConcealedPistolLicenseEntity

        Public Property ConcealedPistolLicenseId As Integer
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property Suffix As String
        Public Property PreviousName As String
        Public Property DayPhone As String
        Public Property SSN As String
        Public Property DriverLicenseNumber As String
        Public Property PermitNumber As String
        Public Property ResidentAddress As String
        Public Property ResidentCity As String
        Public Property ResidentZip As String
        Public Property Race As String
        Public Property Height As String
        Public Property EyeColor As String
        Public Property HairColor As String
        Public Property Status As String
        Public Property BirthDate As DateTime?
        Public Property ApplicationDate As DateTime?
        Public Property GunBoardDate As DateTime?
        Public Property IssueDate As DateTime?
        Public Property ExpirationDate As DateTime?
        Public Property SuspendedDate As DateTime?
        Public Property DeniedDate As DateTime?
        Public Property Duplicate As Boolean?
        Public Property Renewal As Boolean?
        Public Property Sex As String
        Public Property Weight As String
        Public Property DocID As Integer?
        Public Property PistolFreeZone As Boolean?

    End Class

End Namespace
