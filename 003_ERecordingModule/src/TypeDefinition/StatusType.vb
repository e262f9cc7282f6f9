Namespace TypeDefinition
    ''' <summary>
    ''' Status of an ePackage, stored as ePackage.StatusID and ePackageHistory.StatusID through CInt.
    ''' Received is 1 and Rejected is 4, as SoldaZa's ERecordingDal reads those rows.
    ''' </summary>
    Public Enum StatusType
        Received = 1
        Accepted = 2
        Rejected = 4
        ErrorOnReceive = 5
        Reset = 6
    End Enum
End Namespace
