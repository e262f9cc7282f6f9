''' <summary>
''' The validation contract: Validate performs the check, IsValid and ValidityErrors report the
''' outcome, and AddErrorMessage takes a message with optional arguments.
''' </summary>
Public Interface IEntityBase
    Function Validate() As Boolean
    ReadOnly Property IsValid As Boolean
    ReadOnly Property ValidityErrors As List(Of String)

    Sub AddErrorMessage(message As String, ParamArray args() As Object)

End Interface
