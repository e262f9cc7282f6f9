''' <summary>
''' A payment's method type as text, its Decimal amount and a reference ID.
''' </summary>
Public Interface IPayment
    Property MethodType As String
    Property Amount As Decimal
    Property ReferenceId As Integer

End Interface
