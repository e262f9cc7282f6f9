''' <summary>
''' A response for an account: its time, key/value pairs, PRIA response entries and status.
''' </summary>
Public Interface IResponse
    Property InternalAcctId As Integer
    Property DateTimeOf As DateTime
    Property Keys As Dictionary(Of String, String)
    Property PriaResponses As List(Of IPriaResponse)
    Property Status As IStatus

End Interface
