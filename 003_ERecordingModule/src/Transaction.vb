Option Strict On
Option Explicit On

Imports System.Data.Objects.DataClasses
Imports System.Runtime.Serialization

''' <summary>
''' Same entity pattern as Receipt. The different attribute order has no effect.
''' </summary>
<Serializable(), _
 EdmEntityType(NamespaceName:="eRecordingModel", Name:="Transaction"), _
 DataContract(IsReference:=True)> _
Public Class Transaction
    Inherits EntityObject

    <DebuggerNonUserCode()> _
    Public Sub New()
    End Sub

    ''' <summary>
    ''' AffectsCash is the only non-key column declared IsNullable:=False, so the factory takes it
    ''' along with the key. A Transaction built with New instead gets False.
    ''' </summary>
    Public Shared Function CreateTransaction(ByVal newTransactionID As Integer, ByVal newAffectsCash As Boolean) As Transaction
        Dim d As Transaction = New Transaction()
        d.TransactionID = newTransactionID
        d.AffectsCash = newAffectsCash
        Return d
    End Function

#Region "Primitive Properties"

    ''' <summary>
    ''' There are no comments for Property TransactionID in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False), _
     DataMember()> _
    Public Property TransactionID() As Integer
        Get
            Return _TransactionID
        End Get
        Set(ByVal value As Integer)
            ' Re-assigning the current key is skipped. Changing the key of an attached entity
            ' makes ReportPropertyChanging throw.
            If _TransactionID <> value Then
                ReportPropertyChanging("TransactionID")
                _TransactionID = StructuralObject.SetValidValue(value)
                ReportPropertyChanged("TransactionID")
            End If
        End Set
    End Property
    Private _TransactionID As Integer

    ''' <summary>
    ''' There are no comments for Property ReceiptID in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property ReceiptID() As Nullable(Of Integer)
        Get
            Return _ReceiptID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' ReceiptID here is a bare nullable scalar with no navigation property, so Nothing is
            ' allowed and no matching Receipt is checked. ReceiptItemID, RefTransID and
            ' POAReceiptID behave the same way.
            ReportPropertyChanging("ReceiptID")
            _ReceiptID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("ReceiptID")
        End Set
    End Property
    Private _ReceiptID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property ReceiptItemID in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property ReceiptItemID() As Nullable(Of Integer)
        Get
            Return _ReceiptItemID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ReportPropertyChanging("ReceiptItemID")
            _ReceiptItemID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("ReceiptItemID")
        End Set
    End Property
    Private _ReceiptItemID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property AccountID in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property AccountID() As Nullable(Of Integer)
        Get
            Return _AccountID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ReportPropertyChanging("AccountID")
            _AccountID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("AccountID")
        End Set
    End Property
    Private _AccountID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property DocumentID in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property DocumentID() As Nullable(Of Integer)
        Get
            Return _DocumentID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ReportPropertyChanging("DocumentID")
            _DocumentID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("DocumentID")
        End Set
    End Property
    Private _DocumentID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property FeeItemID in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property FeeItemID() As Nullable(Of Integer)
        Get
            Return _FeeItemID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ReportPropertyChanging("FeeItemID")
            _FeeItemID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("FeeItemID")
        End Set
    End Property
    Private _FeeItemID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property RefTransID in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property RefTransID() As Nullable(Of Integer)
        Get
            Return _RefTransID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ReportPropertyChanging("RefTransID")
            _RefTransID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("RefTransID")
        End Set
    End Property
    Private _RefTransID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property POAReceiptID in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property POAReceiptID() As Nullable(Of Integer)
        Get
            Return _POAReceiptID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ReportPropertyChanging("POAReceiptID")
            _POAReceiptID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("POAReceiptID")
        End Set
    End Property
    Private _POAReceiptID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property Amount in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property Amount() As Nullable(Of Decimal)
        Get
            Return _Amount
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            ' Nothing is not zero, and VB lifted arithmetic carries Nothing through. For amounts
            ' 10.00, Nothing and 5.50, adding the values directly gives Nothing. Summing
            ' GetValueOrDefault() gives 15.50.
            ReportPropertyChanging("Amount")
            _Amount = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("Amount")
        End Set
    End Property
    Private _Amount As Nullable(Of Decimal)

    ''' <summary>
    ''' There are no comments for Property PaymentReference in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property PaymentReference() As String
        Get
            Return _PaymentReference
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("PaymentReference")
            ' The True argument permits a null PaymentReference. False would make SetValidValue
            ' throw on Nothing.
            _PaymentReference = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("PaymentReference")
        End Set
    End Property
    Private _PaymentReference As String

    ''' <summary>
    ''' There are no comments for Property PaymentType in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property PaymentType() As String
        Get
            Return _PaymentType
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("PaymentType")
            _PaymentType = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("PaymentType")
        End Set
    End Property
    Private _PaymentType As String

    ''' <summary>
    ''' There are no comments for Property TransactionType in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property TransactionType() As String
        Get
            Return _TransactionType
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("TransactionType")
            _TransactionType = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("TransactionType")
        End Set
    End Property
    Private _TransactionType As String

    ''' <summary>
    ''' There are no comments for Property Void in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property Void() As Nullable(Of Boolean)
        Get
            Return _Void
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ' Void and ReceiptVoid are separate columns, and setting one never changes the other
            ' in this class. Each is three-state, so Nothing needs explicit handling.
            ReportPropertyChanging("Void")
            _Void = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("Void")
        End Set
    End Property
    Private _Void As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property ReceiptVoid in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property ReceiptVoid() As Nullable(Of Boolean)
        Get
            Return _ReceiptVoid
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ReportPropertyChanging("ReceiptVoid")
            _ReceiptVoid = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("ReceiptVoid")
        End Set
    End Property
    Private _ReceiptVoid As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property CreatedDateStamp in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property CreatedDateStamp() As Nullable(Of Date)
        Get
            Return _CreatedDateStamp
        End Get
        Set(ByVal value As Nullable(Of Date))
            ReportPropertyChanging("CreatedDateStamp")
            _CreatedDateStamp = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("CreatedDateStamp")
        End Set
    End Property
    Private _CreatedDateStamp As Nullable(Of Date)

    ''' <summary>
    ''' There are no comments for Property AffectsCash in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False), _
     DataMember()> _
    Public Property AffectsCash() As Boolean
        Get
            Return _AffectsCash
        End Get
        Set(ByVal value As Boolean)
            ' A non-nullable Boolean cannot fail validation. The setter still reports a change on
            ' every assignment, including when the value is unchanged.
            ReportPropertyChanging("AffectsCash")
            _AffectsCash = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("AffectsCash")
        End Set
    End Property
    Private _AffectsCash As Boolean

#End Region

End Class
