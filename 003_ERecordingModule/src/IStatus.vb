''' <summary>
''' Status of a request package or response, with the errors found in it.
''' </summary>
Public Interface IStatus
    Property Description As TypeDefinition.StatusType
    Property Errors As List(Of IRecordingError)
End Interface
