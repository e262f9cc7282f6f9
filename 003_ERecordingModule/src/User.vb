Option Strict On
Option Explicit On

Imports System.Data.Objects.DataClasses
Imports System.Runtime.Serialization

''' <summary>
''' Same entity pattern as Receipt: reference-preserving DataContract and names matching the
''' eRecordingModel User entity.
''' </summary>
<Serializable(), _
 DataContract(IsReference:=True), _
 EdmEntityType(NamespaceName:="eRecordingModel", Name:="User")> _
Public Class User
    Inherits EntityObject

    ''' <summary>
    ''' Required by Entity Framework materialization and by deserialization.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only the key is set, so every flag below starts as Nothing rather than False.
    ''' </summary>
    Public Shared Function CreateUser(ByVal newUserID As Integer) As User
        Dim d As User = New User()
        d.UserID = newUserID
        Return d
    End Function

#Region "Primitive Properties"

    ''' <summary>
    ''' There are no comments for Property UserID in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False), _
     DataMember()> _
    Public Property UserID() As Integer
        Get
            Return _UserID
        End Get
        Set(ByVal value As Integer)
            ' Re-assigning the current key is a no-op. Changing the key of a tracked entity makes
            ' ReportPropertyChanging throw.
            If _UserID <> value Then
                ReportPropertyChanging("UserID")
                _UserID = StructuralObject.SetValidValue(value)
                ReportPropertyChanged("UserID")
            End If
        End Set
    End Property
    Private _UserID As Integer

    ''' <summary>
    ''' There are no comments for Property UserName in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            ' Nothing is accepted, and no uniqueness check is made in this class.
            ReportPropertyChanging("UserName")
            _UserName = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("UserName")
        End Set
    End Property
    Private _UserName As String

    ''' <summary>
    ''' There are no comments for Property FullName in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property FullName() As String
        Get
            Return _FullName
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("FullName")
            _FullName = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("FullName")
        End Set
    End Property
    Private _FullName As String

    ''' <summary>
    ''' There are no comments for Property Password in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            ReportPropertyChanging("Password")
            _Password = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("Password")
        End Set
    End Property
    Private _Password As String

    ''' <summary>
    ''' There are no comments for Property CashDrawerID in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property CashDrawerID() As Nullable(Of Integer)
        Get
            Return _CashDrawerID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' This column shares its name with Receipt.CashDrawerID, but nothing in these classes
            ' links the two.
            ReportPropertyChanging("CashDrawerID")
            _CashDrawerID = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("CashDrawerID")
        End Set
    End Property
    Private _CashDrawerID As Nullable(Of Integer)

    ''' <summary>
    ''' There are no comments for Property Active in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property Active() As Nullable(Of Boolean)
        Get
            Return _Active
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ' Active and the other Boolean flags in this class are three-state. A user with Active
            ' = Nothing fails both "If u.Active" and "If Not u.Active", so callers must pick a
            ' default with GetValueOrDefault.
            ReportPropertyChanging("Active")
            _Active = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("Active")
        End Set
    End Property
    Private _Active As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property Internal in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property Internal() As Nullable(Of Boolean)
        Get
            Return _Internal
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ReportPropertyChanging("Internal")
            _Internal = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("Internal")
        End Set
    End Property
    Private _Internal As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property RequireReceiptLogin in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property RequireReceiptLogin() As Nullable(Of Boolean)
        Get
            Return _RequireReceiptLogin
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ReportPropertyChanging("RequireReceiptLogin")
            _RequireReceiptLogin = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("RequireReceiptLogin")
        End Set
    End Property
    Private _RequireReceiptLogin As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property WorkflowEnabled in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property WorkflowEnabled() As Nullable(Of Boolean)
        Get
            Return _WorkflowEnabled
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ReportPropertyChanging("WorkflowEnabled")
            _WorkflowEnabled = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("WorkflowEnabled")
        End Set
    End Property
    Private _WorkflowEnabled As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property LockDeptFilter in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property LockDeptFilter() As Nullable(Of Boolean)
        Get
            Return _LockDeptFilter
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ReportPropertyChanging("LockDeptFilter")
            _LockDeptFilter = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("LockDeptFilter")
        End Set
    End Property
    Private _LockDeptFilter As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property Title in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            ' The True argument permits a null Title. The setter reports a change even when the
            ' value is unchanged.
            ReportPropertyChanging("Title")
            _Title = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("Title")
        End Set
    End Property
    Private _Title As String

    ''' <summary>
    ''' There are no comments for Property SystemUser in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property SystemUser() As Nullable(Of Boolean)
        Get
            Return _SystemUser
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ReportPropertyChanging("SystemUser")
            _SystemUser = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("SystemUser")
        End Set
    End Property
    Private _SystemUser As Nullable(Of Boolean)

    ''' <summary>
    ''' There are no comments for Property TrackPrinting in the schema.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), _
     DataMember()> _
    Public Property TrackPrinting() As Nullable(Of Boolean)
        Get
            Return _TrackPrinting
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ReportPropertyChanging("TrackPrinting")
            _TrackPrinting = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("TrackPrinting")
        End Set
    End Property
    Private _TrackPrinting As Nullable(Of Boolean)

#End Region

End Class
