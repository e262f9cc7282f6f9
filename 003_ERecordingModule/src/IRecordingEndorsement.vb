' Holds the recording stamp data for one document: who recorded it, instrument and receipt
' numbers, page count, volume and page, recording time with a text form, fee list, total and
' document sequence.
Imports ERecordingModule.TypeDefinition

Public Interface IRecordingEndorsement
    Property CreatedByName As String
    Property InstrumentNumber As String
    Property ReceiptNumber As String
    Property Pages As Integer
    Property Volume As String
    Property DateTimeRecorded As Nullable(Of DateTime)
    ReadOnly Property DateTimeRecordedText As String
    Property VolumePage As String

    Property TotalAmount As Decimal
    Property RecordingFees As List(Of IFee)

    Property DocSequence As Integer


End Interface
