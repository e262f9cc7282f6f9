' Carries one document through the PT55 report build as plain settable properties with no logic or
' constructor, so callers set every value. It holds document fields, the Legals and Parties
' collections, and four single-party slots.
Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' A document of the PT55 report while its parties and legals are attached.
    ''' </summary>
    Public Class PT55IntermediaryResult

        Public Property DocumentId As Integer

        Public Property DocumentNumber As String

        Public Property RecordDateTime As DateTime?

        Public Property Book As String

        Public Property Page As String

        Public Property SequenceNumber As String

        Public Property ParcelNumber As String

        Public Property RNNumber As String

        Public Property ExemptionNumber As String

        Public Property Memo As String

        Public Property Notes As String

        Public Property InstrumentName As String

        ''' <summary>
        ''' Consideration, DocumentDate and TransferFee are nullable, so a reader must handle
        ''' Nothing for each.
        ''' </summary>
        Public Property Consideration As Decimal?

        Public Property DocumentDate As DateTime?

        Public Property TransferFee As Decimal?

        Public Property Legals As IEnumerable(Of DocuProCommon.Entities.LegalEntity)

        Public Property Parties As IEnumerable(Of PT55Party)

        ''' <summary>
        ''' PrimaryGrantor through OtherGrantee are separate from Parties, and no code here keeps
        ''' them in step with it.
        ''' </summary>
        Public Property PrimaryGrantor As PT55Party

        Public Property PrimaryGrantee As PT55Party

        Public Property OtherGrantor As PT55Party

        Public Property OtherGrantee As PT55Party

    End Class

End Namespace
