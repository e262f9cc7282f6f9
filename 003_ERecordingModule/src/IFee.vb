''' <summary>
''' A named fee whose amount is held as a Decimal.
''' </summary>
Public Interface IFee
    Property Amount As Decimal
    Property Name As String
End Interface
