' Represents one eRejectionReason row for Entity Framework: the key eRejectionReasonID, a nullable
' Reason text, a nullable SortOrder and a nullable Active flag. The factory fills in only the key,
' so the other values stay Nothing until assigned. Each setter calls its Changing hook, reports
' the change to the inherited tracker, stores the value through SetValidValue, then reports
' completion and calls its Changed hook. Only the key setter skips all of this when the value is
' unchanged.
Option Explicit On
Option Infer Off
Imports System.Runtime.Serialization
Imports System.Data.Objects.DataClasses

'''<summary>
''' There are no comments for ERecordingModule.eRejectionReason in the schema.
'''</summary>
<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="eRejectionReason")>  _
<Serializable()> _
<DataContractAttribute(IsReference:=True)> _
Partial Public Class eRejectionReason
    Inherits EntityObject
#Region "Factory Method"
'''<summary> 
'''Create a new eRejectionReason object.
'''</summary>
'''<param name="eRejectionReasonID">Initial value of the eRejectionReasonID property.</param>
    Public Shared Function CreateeRejectionReason(eRejectionReasonID As Integer) As eRejectionReason
        ' Reason, SortOrder and Active are left as Nothing, so a reason created this way has no
        ' text and no Active flag until they are set.
        Dim eRejectionReason As eRejectionReason = New eRejectionReason()
        eRejectionReason.eRejectionReasonID = eRejectionReasonID
        Return eRejectionReason
    End Function
#End Region
#Region "Primitive Properties"
'''<summary>
''' There are no comments for Property eRejectionReasonID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property eRejectionReasonID() As Integer
        Get
            Return Me._eRejectionReasonID
        End Get
        Set(ByVal value As Integer)
            ' Reassigning the current key does nothing, so no key change is reported; the
            ' framework would reject such a change for an entity it tracks.
            If (Me._eRejectionReasonID <> value) Then
                Me.OneRejectionReasonIDChanging(value)
                Me.ReportPropertyChanging("eRejectionReasonID")
                Me._eRejectionReasonID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("eRejectionReasonID")
                ' Runs after the new key is stored, so a hook reading eRejectionReasonID sees the
                ' updated value.
                Me.OneRejectionReasonIDChanged
            End If
        End Set
    End Property
    Private _eRejectionReasonID As Integer
Partial Private Sub OneRejectionReasonIDChanging(value As Integer)
End Sub
Partial Private Sub OneRejectionReasonIDChanged()
End Sub

'''<summary>
''' There are no comments for Property Reason in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Reason() As String
        Get
            Return Me._Reason
        End Get
        Set(ByVal value As String)
            Me.OnReasonChanging(value)
            Me.ReportPropertyChanging("Reason")
            ' The True argument lets Nothing through. With False, a null value would raise a
            ' ConstraintException instead.
            Me._Reason = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Reason")
            Me.OnReasonChanged
        End Set
    End Property
    Private _Reason As String
Partial Private Sub OnReasonChanging(value As String)
End Sub
Partial Private Sub OnReasonChanged()
End Sub

'''<summary>
''' There are no comments for Property SortOrder in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property SortOrder() As Global.System.Nullable(Of Integer)
        Get
            Return Me._SortOrder
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.OnSortOrderChanging(value)
            Me.ReportPropertyChanging("SortOrder")
            ' Any integer is accepted, and two reasons may share the same SortOrder; this class
            ' applies no ordering itself.
            Me._SortOrder = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SortOrder")
            Me.OnSortOrderChanged
        End Set
    End Property
    Private _SortOrder As Global.System.Nullable(Of Integer)
Partial Private Sub OnSortOrderChanging(value As Global.System.Nullable(Of Integer))
End Sub
Partial Private Sub OnSortOrderChanged()
End Sub

'''<summary>
''' There are no comments for Property Active in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Active() As Global.System.Nullable(Of Boolean)
        Get
            ' Holds True, False or Nothing. In a VB If test, Nothing behaves like False, so an
            ' unset flag reads as not active.
            Return Me._Active
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.OnActiveChanging(value)
            Me.ReportPropertyChanging("Active")
            Me._Active = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Active")
            Me.OnActiveChanged
        End Set
    End Property
    Private _Active As Global.System.Nullable(Of Boolean)
Partial Private Sub OnActiveChanging(value As Global.System.Nullable(Of Boolean))
End Sub
Partial Private Sub OnActiveChanged()
End Sub
#End Region
End Class
