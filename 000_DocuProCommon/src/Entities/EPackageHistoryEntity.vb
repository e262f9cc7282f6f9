' Holds one history entry of an e-package: title, details, status, user, workstation and time.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ePackageHistory table.
    ''' </summary>
    Public Class EPackageHistoryEntity

        Public Property ID As Integer
        Public Property Details As String
        Public Property Workstation As String
        Public Property ePackageID As Integer?
        Public Property StatusID As Integer?
        ''' <summary>
        ''' Shares its name with its type; code added to this class that means System.DateTime may
        ''' need to qualify it.
        ''' </summary>
        Public Property DateTime As DateTime?
        Public Property UserID As Integer
        Public Property Title As String

    End Class

End Namespace
