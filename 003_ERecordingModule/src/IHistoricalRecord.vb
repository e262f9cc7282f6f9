''' <summary>
''' One status event in a package's history: the status, user, workstation, time and details, plus a
''' read-only status type and title.
''' </summary>
Public Interface IHistoricalRecord
    Property Id As Integer

    Property StatusId As Integer

    ReadOnly Property StatusType As TypeDefinition.StatusType


    Property ePackageId As Integer

    Property EventDateTime As DateTime

    Property UserId As Integer

    ReadOnly Property Title As String

    Property Details As String

    Property Workstation As String

End Interface
