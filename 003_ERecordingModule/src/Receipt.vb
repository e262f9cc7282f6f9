Option Strict On
Option Explicit On

Imports System.Data.Objects.DataClasses
Imports System.Runtime.Serialization

''' <summary>
''' Marked both Serializable and DataContract with IsReference so that a Receipt reached twice in
''' one serialized graph is written once and then referenced, not duplicated. The EdmEntityType
''' names must match the Receipt entity in the eRecordingModel conceptual model, or the mapping
''' fails when the model loads.
''' </summary>
<Serializable(), _
 DataContract(IsReference:=True), _
 EdmEntityType(NamespaceName:="eRecordingModel", Name:="Receipt")> _
Public Class Receipt
    Inherits EntityObject

    ''' <summary>
    ''' Entity Framework materialization and deserialization both need this parameterless
    ''' constructor. DebuggerNonUserCode makes the debugger step over it.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets only the key, because it is the one member that cannot be null. Every other column
    ''' starts as Nothing. The returned object is detached until it is added to a context.
    ''' </summary>
    Public Shared Function CreateReceipt(ByVal newReceiptID As Integer) As Receipt
        Dim d As Receipt = New Receipt()
        d.ReceiptID = newReceiptID
        Return d
    End Function

#Region "Primitive Properties"


    ''' <summary>
    ''' There are no comments for Property ReceiptID in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ReceiptID() As Integer
        Get
            Return _ReceiptID
        End Get
        Set(ByVal value As Integer)
            ' The key setter skips change reporting when the value is unchanged, so re-assigning
            ' the current key on a tracked entity does nothing. Actually changing the key of an
            ' entity attached to an ObjectContext makes ReportPropertyChanging throw.
            If _ReceiptID <> value Then
                ' The string must equal the property name exactly, because the change tracker
                ' looks the member up by this name. Renaming the property means renaming this
                ' string and the model entry with it.
                ReportPropertyChanging("ReceiptID")
                ' Until a key is assigned, ReceiptID holds the Integer default of 0.
                _ReceiptID = StructuralObject.SetValidValue(value)
                ReportPropertyChanged("ReceiptID")
            End If
        End Set
    End Property
    Private _ReceiptID As Integer

    ''' <summary>
    ''' There are no comments for Property CashDrawerID in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CashDrawerID() As Nullable(Of Integer)
        Get
            Return _CashDrawerID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Unlike the key, this setter reports a change even when the same value is assigned,
            ' so any assignment marks a tracked entity as modified. Changing is reported before
            ' the field is written so the tracker can capture the original value, and Changed is
            ' reported after.
            ReportPropertyChanging("CashDrawerID")
            ' Nothing means no cash drawer is recorded, which is distinct from a drawer ID of 0.
            _CashDrawerID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("CashDrawerID")
        End Set
    End Property
    Private _CashDrawerID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property UserID in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property UserID() As Nullable(Of Integer)
        Get
            Return _UserID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ReportPropertyChanging("UserID")
            _UserID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("UserID")
        End Set
    End Property
    Private _UserID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property ReceiptNumber in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReceiptNumber() As String
        Get
            Return _ReceiptNumber
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("ReceiptNumber")
            ' The True argument lets SetValidValue accept Nothing; with False it throws on a null
            ' string. It must stay in step with IsNullable:=True on the attribute above.
            _ReceiptNumber = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("ReceiptNumber")
        End Set
    End Property
    Private _ReceiptNumber As String

    ''' <summary>
    ''' There are no comments for Property Type in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("Type")
            _Type = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("Type")
        End Set
    End Property
    Private _Type As String

    ''' <summary>
    ''' There are no comments for Property ReceiptDateTime in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReceiptDateTime() As Nullable(Of Date)
        Get
            Return _ReceiptDateTime
        End Get
        Set(ByVal value As Nullable(Of Date))
            ReportPropertyChanging("ReceiptDateTime")
            _ReceiptDateTime = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("ReceiptDateTime")
        End Set
    End Property
    Private _ReceiptDateTime As Nullable(Of Date)

    ''' <summary>
    ''' There are no comments for Property CustomerID in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CustomerID() As Nullable(Of Integer)
        Get
            Return _CustomerID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ReportPropertyChanging("CustomerID")
            _CustomerID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("CustomerID")
        End Set
    End Property
    Private _CustomerID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property CustomerName in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CustomerName() As String
        Get
            Return _CustomerName
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("CustomerName")
            _CustomerName = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("CustomerName")
        End Set
    End Property
    Private _CustomerName As String

    ''' <summary>
    ''' There are no comments for Property CustomerAdd1 in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CustomerAdd1() As String
        Get
            Return _CustomerAdd1
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("CustomerAdd1")
            _CustomerAdd1 = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("CustomerAdd1")
        End Set
    End Property
    Private _CustomerAdd1 As String

    ''' <summary>
    ''' There are no comments for Property CustomerAdd2 in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CustomerAdd2() As String
        Get
            Return _CustomerAdd2
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("CustomerAdd2")
            _CustomerAdd2 = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("CustomerAdd2")
        End Set
    End Property
    Private _CustomerAdd2 As String

    ''' <summary>
    ''' There are no comments for Property CustomerCity in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CustomerCity() As String
        Get
            Return _CustomerCity
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("CustomerCity")
            _CustomerCity = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("CustomerCity")
        End Set
    End Property
    Private _CustomerCity As String

    ''' <summary>
    ''' There are no comments for Property CustomerState in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CustomerState() As String
        Get
            Return _CustomerState
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("CustomerState")
            _CustomerState = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("CustomerState")
        End Set
    End Property
    Private _CustomerState As String

    ''' <summary>
    ''' There are no comments for Property CustomerZip in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CustomerZip() As String
        Get
            Return _CustomerZip
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("CustomerZip")
            _CustomerZip = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("CustomerZip")
        End Set
    End Property
    Private _CustomerZip As String

    ''' <summary>
    ''' There are no comments for Property Memo in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Memo() As String
        Get
            Return _Memo
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("Memo")
            _Memo = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("Memo")
        End Set
    End Property
    Private _Memo As String

    ''' <summary>
    ''' There are no comments for Property ReturnName in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReturnName() As String
        Get
            Return _ReturnName
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("ReturnName")
            _ReturnName = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("ReturnName")
        End Set
    End Property
    Private _ReturnName As String

    ''' <summary>
    ''' There are no comments for Property ReturnAdd1 in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReturnAdd1() As String
        Get
            Return _ReturnAdd1
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("ReturnAdd1")
            _ReturnAdd1 = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("ReturnAdd1")
        End Set
    End Property
    Private _ReturnAdd1 As String

    ''' <summary>
    ''' There are no comments for Property ReturnAdd2 in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReturnAdd2() As String
        Get
            Return _ReturnAdd2
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("ReturnAdd2")
            _ReturnAdd2 = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("ReturnAdd2")
        End Set
    End Property
    Private _ReturnAdd2 As String

    ''' <summary>
    ''' There are no comments for Property ReturnCity in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReturnCity() As String
        Get
            Return _ReturnCity
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("ReturnCity")
            _ReturnCity = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("ReturnCity")
        End Set
    End Property
    Private _ReturnCity As String

    ''' <summary>
    ''' There are no comments for Property ReturnState in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReturnState() As String
        Get
            Return _ReturnState
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("ReturnState")
            _ReturnState = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("ReturnState")
        End Set
    End Property
    Private _ReturnState As String

    ''' <summary>
    ''' There are no comments for Property ReturnZip in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReturnZip() As String
        Get
            Return _ReturnZip
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("ReturnZip")
            _ReturnZip = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("ReturnZip")
        End Set
    End Property
    Private _ReturnZip As String

    ''' <summary>
    ''' There are no comments for Property Void in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Void() As Nullable(Of Boolean)
        Get
            Return _Void
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ' Void has three states: Nothing, False and True. In a VB If, Nothing behaves as
            ' False, and Not Nothing is still Nothing. A receipt with Void = Nothing therefore
            ' fails both "If r.Void" and "If Not r.Void". Use HasValue or GetValueOrDefault to
            ' decide which branch it belongs to.
            ReportPropertyChanging("Void")
            _Void = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("Void")
        End Set
    End Property
    Private _Void As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property Printed in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Printed() As Nullable(Of Boolean)
        Get
            Return _Printed
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ReportPropertyChanging("Printed")
            _Printed = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("Printed")
        End Set
    End Property
    Private _Printed As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property Changed in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Changed() As Nullable(Of Boolean)
        Get
            Return _Changed
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ' Changed is an ordinary persisted column. It is separate from the entity's own change
            ' tracking, which every setter drives through ReportPropertyChanged.
            ReportPropertyChanging("Changed")
            _Changed = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("Changed")
        End Set
    End Property
    Private _Changed As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property CreateDateTime in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CreateDateTime() As Nullable(Of Date)
        Get
            Return _CreateDateTime
        End Get
        Set(ByVal value As Nullable(Of Date))
            ReportPropertyChanging("CreateDateTime")
            _CreateDateTime = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("CreateDateTime")
        End Set
    End Property
    Private _CreateDateTime As Nullable(Of Date)

    ''' <summary>
    ''' There are no comments for Property eRecorded in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property eRecorded() As Nullable(Of Boolean)
        Get
            Return _eRecorded
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ReportPropertyChanging("eRecorded")
            _eRecorded = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("eRecorded")
        End Set
    End Property
    Private _eRecorded As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property eVendorID in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property eVendorID() As Nullable(Of Integer)
        Get
            ' eVendorID and ePackageID are plain nullable integers with no navigation property in
            ' this class. Nothing here checks that they refer to existing rows.
            Return _eVendorID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ReportPropertyChanging("eVendorID")
            _eVendorID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("eVendorID")
        End Set
    End Property
    Private _eVendorID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property ePackageID in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ePackageID() As Nullable(Of Integer)
        Get
            Return _ePackageID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ReportPropertyChanging("ePackageID")
            _ePackageID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("ePackageID")
        End Set
    End Property
    Private _ePackageID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property CustomerEmail in the schema.
    ''' </summary>
    <DataMember(), _
    EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CustomerEmail() As String
        Get
            Return _CustomerEmail
        End Get
        Set(ByVal value As String)
            ' The value is stored exactly as given. No format check is made here, and Nothing is
            ' accepted.
            ReportPropertyChanging("CustomerEmail")
            _CustomerEmail = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("CustomerEmail")
        End Set
    End Property
    Private _CustomerEmail As String

#End Region

End Class
