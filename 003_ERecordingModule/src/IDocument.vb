' Defines a recorded document: its number, instrument, recording date, page count, money amounts,
' creator, receipt and e-package links, images and transaction fees. Nullable members let those
' values be absent, and TotalAmount is exposed as a method.
Imports System.Data.Entity

Public Interface IDocument
    Property Id As Integer
    Property Number As String
    Property InstrumentID As Integer
    Property RecordedDate As Nullable(Of DateTime)
    Property Pages As Nullable(Of Int32)
    Property Consideration As Nullable(Of Decimal)
    Property MortgageAmount As Nullable(Of Decimal)
    Property CreatorID As Nullable(Of Int32)
    Property CreatedByName As String
    Property eRecorded As Nullable(Of Boolean)
    Property ePackageId As Integer
    Property ReceiptId As Integer
    Property ReceiptNumber As String

    Property Instrument As IDocumentInstrument

    Property DocumentSequence As Integer

    Property Images As IEnumerable(Of IDocumentImage)

    ''' <summary>
    ''' Images and TransactionFees are typed as IEnumerable, so callers can only read them in
    ''' sequence or assign a whole new collection.
    ''' </summary>
    Property TransactionFees As IEnumerable(Of IFee)

    Function TotalAmount() As Decimal

End Interface
