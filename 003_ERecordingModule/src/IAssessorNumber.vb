''' <summary>
''' Wraps a single assessor number as a string value.
''' </summary>
Public Interface IAssessorNumber
    Property Value As String

End Interface
