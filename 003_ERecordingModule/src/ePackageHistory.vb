Option Explicit On
Option Infer Off
Imports System.Runtime.Serialization
Imports System.Data.Objects.DataClasses

'''<summary>
''' There are no comments for ERecordingModule.ePackageHistory in the schema.
'''</summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="ePackageHistory")>  _
<DataContractAttribute(IsReference:=True)> _
Partial Public Class ePackageHistory
    Inherits EntityObject
#Region "Factory Method"
'''<summary> 
'''Create a new ePackageHistory object.
'''</summary>
'''<param name="id">Initial value of the ID property.</param>
'''<param name="statusID">Initial value of the StatusID property.</param>
'''<param name="ePackageID">Initial value of the ePackageID property.</param>
'''<param name="userID">Initial value of the UserID property.</param>
    Public Shared Function CreateePackageHistory(id As Integer, statusID As Integer, ePackageID As Integer, userID As Integer) As ePackageHistory
        ' The factory sets status, package and user. DateTime, Title, Details and Workstation
        ' stay Nothing, so a history row has no timestamp unless the caller sets one after
        ' creation.
        Dim ePackageHistory As ePackageHistory = New ePackageHistory()
        ePackageHistory.ID = id
        ePackageHistory.StatusID = statusID
        ePackageHistory.ePackageID = ePackageID
        ePackageHistory.UserID = userID
        Return ePackageHistory
    End Function
#End Region
#Region "Primitive Properties"
'''<summary>
''' There are no comments for Property ID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            ' This equality check guards the key only. Reassigning the same ID is a no-op and
            ' nothing is reported.
            If (Me._ID <> value) Then
                Me.OnIDChanging(value)
                Me.ReportPropertyChanging("ID")
                Me._ID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ID")
                Me.OnIDChanged
            End If
        End Set
    End Property
    Private _ID As Integer
Private Partial Sub OnIDChanging(value As Integer)
End Sub
Private Partial Sub OnIDChanged()
End Sub

'''<summary>
''' There are no comments for Property StatusID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property StatusID() As Integer
        Get
            Return Me._StatusID
        End Get
        Set(ByVal value As Integer)
            ' This setter has no equality check, so every assignment reports a change, even to
            ' the current StatusID.
            Me.OnStatusIDChanging(value)
            Me.ReportPropertyChanging("StatusID")
            Me._StatusID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("StatusID")
            Me.OnStatusIDChanged
        End Set
    End Property
    Private _StatusID As Integer
Private Partial Sub OnStatusIDChanging(value As Integer)
End Sub
Private Partial Sub OnStatusIDChanged()
End Sub

'''<summary>
''' There are no comments for Property ePackageID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property ePackageID() As Integer
        Get
            Return Me._ePackageID
        End Get
        Set(ByVal value As Integer)
            Me.OnePackageIDChanging(value)
            Me.ReportPropertyChanging("ePackageID")
            Me._ePackageID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ePackageID")
            Me.OnePackageIDChanged
        End Set
    End Property
    Private _ePackageID As Integer
Private Partial Sub OnePackageIDChanging(value As Integer)
End Sub
Private Partial Sub OnePackageIDChanged()
End Sub

'''<summary>
''' There are no comments for Property DateTime in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property DateTime() As Global.System.Nullable(Of Date)
        Get
            ' Inside this class the bare name DateTime resolves to this property, not the
            ' System type. That is why the type is written as Date. Code added here must use
            ' Date or Global.System.DateTime.
            Return Me._DateTime
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.OnDateTimeChanging(value)
            Me.ReportPropertyChanging("DateTime")
            Me._DateTime = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateTime")
            Me.OnDateTimeChanged
        End Set
    End Property
    Private _DateTime As Global.System.Nullable(Of Date)
Private Partial Sub OnDateTimeChanging(value As Global.System.Nullable(Of Date))
End Sub
Private Partial Sub OnDateTimeChanged()
End Sub

'''<summary>
''' There are no comments for Property UserID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property UserID() As Integer
        Get
            Return Me._UserID
        End Get
        Set(ByVal value As Integer)
            Me.OnUserIDChanging(value)
            Me.ReportPropertyChanging("UserID")
            Me._UserID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("UserID")
            Me.OnUserIDChanged
        End Set
    End Property
    Private _UserID As Integer
Private Partial Sub OnUserIDChanging(value As Integer)
End Sub
Private Partial Sub OnUserIDChanged()
End Sub

'''<summary>
''' There are no comments for Property Title in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Title() As String
        Get
            Return Me._Title
        End Get
        Set(ByVal value As String)
            Me.OnTitleChanging(value)
            Me.ReportPropertyChanging("Title")
            ' True marks the string as nullable, so Nothing is accepted and stored. Every
            ' optional string on these entities is set the same way.
            Me._Title = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Title")
            Me.OnTitleChanged
        End Set
    End Property
    Private _Title As String
Private Partial Sub OnTitleChanging(value As String)
End Sub
Private Partial Sub OnTitleChanged()
End Sub

'''<summary>
''' There are no comments for Property Details in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Details() As String
        Get
            Return Me._Details
        End Get
        Set(ByVal value As String)
            Me.OnDetailsChanging(value)
            Me.ReportPropertyChanging("Details")
            Me._Details = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Details")
            Me.OnDetailsChanged
        End Set
    End Property
    Private _Details As String
Private Partial Sub OnDetailsChanging(value As String)
End Sub
Private Partial Sub OnDetailsChanged()
End Sub

'''<summary>
''' There are no comments for Property Workstation in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Workstation() As String
        Get
            Return Me._Workstation
        End Get
        Set(ByVal value As String)
            Me.OnWorkstationChanging(value)
            Me.ReportPropertyChanging("Workstation")
            Me._Workstation = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Workstation")
            Me.OnWorkstationChanged
        End Set
    End Property
    Private _Workstation As String
Private Partial Sub OnWorkstationChanging(value As String)
End Sub
Private Partial Sub OnWorkstationChanged()
End Sub
#End Region
End Class
