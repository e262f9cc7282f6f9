' Holds one recorded document's row as plain properties with no logic, plus four collections of
' related rows (instruments, images, legals, parties). Nullable value types stand for columns that
' may be NULL; reading .Value on one that is Nothing throws InvalidOperationException, so check
' HasValue first. The collections start as empty lists, so a new instance can be filled with Add
' without a null check.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Documents table.
    ''' </summary>
    Public Class DocumentEntity

        Public Property DocumentId As Integer
        Public Property DocumentNumber As String
        ''' <summary>
        ''' Stored separately from DocumentNumber; nothing in this class derives one from the other,
        ''' so code that changes one must set the other itself.
        ''' </summary>
        Public Property DocumentNumberPadded As String
        Public Property DepartmentId As Integer?
        Public Property CustomerId As Integer?
        Public Property ReceiptId As Integer?
        Public Property DateRecorded As DateTime?
        Public Property DocumentDate As DateTime?
        Public Property DateReturned As DateTime?
        Public Property ValidatedDate As DateTime?
        Public Property IsERecorded As Boolean?
        Public Property Pages As Integer?
        Public Property Notes As String
        Public Property InternalNotes As String
        Public Property UCCDescription As String
        Public Property ReleasedBy As String
        Public Property ReceivedFrom As String
        Public Property ReturnTo As String
        Public Property ReturnAddressLine1 As String
        Public Property ReturnAddressLine2 As String
        Public Property ReturnCity As String
        Public Property ReturnState As String
        Public Property ReturnZip As String
        Public Property Source As String
        Public Property ReturnMethod As String
        Public Property ReturnToSelectionName As String
        Public Property FileNumber As String
        Public Property PrintReturnLabel As Boolean?
        Public Property EVendorId As Integer?
        Public Property CreateDateTime As DateTime?
        Public Property CreatorId As Integer?
        Public Property LastModifiedDateTime As DateTime?
        Public Property LastModificationId As Integer?
        Public Property ModifiedDate As DateTime?

        ''' <summary>
        ''' Overridable so a derived type can replace the getter; the initializer runs for each
        ''' instance, so two documents never share one list.
        ''' </summary>
        Public Overridable Property DocumentInstruments As ICollection(Of DocumentInstrumentEntity) = New List(Of DocumentInstrumentEntity)
        Public Overridable Property Images As ICollection(Of ImageEntity) = New List(Of ImageEntity)
        Public Overridable Property Legals As ICollection(Of LegalEntity) = New List(Of LegalEntity)
        Public Overridable Property Parties As ICollection(Of PartyEntity) = New List(Of PartyEntity)

    End Class

End Namespace
