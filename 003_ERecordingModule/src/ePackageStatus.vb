Option Explicit On
Option Infer Off
Imports System.Runtime.Serialization
Imports System.Data.Objects.DataClasses

'''<summary>
''' There are no comments for ERecordingModule.ePackageStatus in the schema.
'''</summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="ePackageStatus")>  _
<DataContractAttribute(IsReference:=True)> _
Partial Public Class ePackageStatus
    Inherits EntityObject
#Region "Factory Method"
'''<summary> 
'''Create a new ePackageStatus object.
'''</summary>
'''<param name="statusID">Initial value of the StatusID property.</param>
    Public Shared Function CreateePackageStatus(statusID As Integer) As ePackageStatus
        ' The key of this entity is StatusID, not ID. ePackageHistory.StatusID holds Integer
        ' values of the same type. The factory leaves Status text as Nothing.
        Dim ePackageStatus As ePackageStatus = New ePackageStatus()
        ePackageStatus.StatusID = statusID
        Return ePackageStatus
    End Function
#End Region
#Region "Primitive Properties"
'''<summary>
''' There are no comments for Property StatusID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property StatusID() As Integer
        Get
            Return Me._StatusID
        End Get
        Set(ByVal value As Integer)
            ' Key setter: reassigning the current StatusID is a no-op. A different value
            ' reports one Changing/Changed pair.
            If (Me._StatusID <> value) Then
                Me.OnStatusIDChanging(value)
                Me.ReportPropertyChanging("StatusID")
                Me._StatusID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("StatusID")
                Me.OnStatusIDChanged
            End If
        End Set
    End Property
    Private _StatusID As Integer
Partial Private Sub OnStatusIDChanging(value As Integer)
End Sub
Partial Private Sub OnStatusIDChanged()
End Sub

'''<summary>
''' There are no comments for Property Status in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Status() As String
        Get
            Return Me._Status
        End Get
        Set(ByVal value As String)
            Me.OnStatusChanging(value)
            Me.ReportPropertyChanging("Status")
            ' True allows Nothing, so a status row may exist without any text.
            Me._Status = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Status")
            Me.OnStatusChanged
        End Set
    End Property
    Private _Status As String
Partial Private Sub OnStatusChanging(value As String)
End Sub
Partial Private Sub OnStatusChanged()
End Sub
#End Region
End Class
