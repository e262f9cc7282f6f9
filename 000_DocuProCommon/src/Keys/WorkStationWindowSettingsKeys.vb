Namespace DocuProCommon.Keys

    ''' <summary>
    ''' The option keys of the window positions a workstation keeps, as public constants (resetting the
    ''' form positions sets each of them). The code names none of them, so none is listed yet.
    ''' </summary>
    Public Class WorkStationWindowSettingsKeys

    End Class

End Namespace
