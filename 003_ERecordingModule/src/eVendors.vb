' Holds one eVendors row for Entity Framework: the key eVendorID, a required CustomerID, and five
' nullable strings for name, code, payment type, username and password. The factory takes both
' non-nullable integers, so a new instance has values for each, while the strings start as
' Nothing. Every setter runs a Changing hook, reports to the inherited change tracker, stores the
' value through SetValidValue, reports completion and runs a Changed hook. Only the key setter
' skips this when the value is equal. Every property carries DataMember, so all of them take part
' in data-contract serialization.
Option Explicit On
Option Infer Off
Imports System.Runtime.Serialization
Imports System.Data.Objects.DataClasses

'''<summary>
''' There are no comments for ERecordingModule.eVendors in the schema.
'''</summary>
<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="eVendors")>  _
<Serializable()> _
<DataContractAttribute(IsReference:=True)> _
Partial Public Class eVendors
    Inherits EntityObject
#Region "Factory Method"
'''<summary> 
'''Create a new eVendors object.
'''</summary>
'''<param name="eVendorID">Initial value of the eVendorID property.</param>
'''<param name="customerID">Initial value of the CustomerID property.</param>
    Public Shared Function CreateeVendors(eVendorID As Integer, customerID As Integer) As eVendors
        ' Starts detached, with eVendorID and CustomerID both 0 until the next two assignments.
        Dim eVendors As eVendors = New eVendors()
        ' With eVendorID = 0 the key guard sees the default and skips notifications; any other
        ' value fires them.
        eVendors.eVendorID = eVendorID
        ' CustomerID has no equality guard, so this assignment always reports a change, even when
        ' the value is 0.
        eVendors.CustomerID = customerID
        Return eVendors
    End Function
#End Region
#Region "Primitive Properties"
'''<summary>
''' There are no comments for Property eVendorID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property eVendorID() As Integer
        Get
            Return Me._eVendorID
        End Get
        Set(ByVal value As Integer)
            ' Equal keys are ignored, which avoids reporting a key change that Entity Framework
            ' rejects once the entity is tracked.
            If (Me._eVendorID <> value) Then
                Me.OneVendorIDChanging(value)
                Me.ReportPropertyChanging("eVendorID")
                Me._eVendorID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("eVendorID")
                Me.OneVendorIDChanged
            End If
        End Set
    End Property
    Private _eVendorID As Integer
Partial Private Sub OneVendorIDChanging(value As Integer)
End Sub
Partial Private Sub OneVendorIDChanged()
End Sub

'''<summary>
''' There are no comments for Property VendorName in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property VendorName() As String
        Get
            Return Me._VendorName
        End Get
        Set(ByVal value As String)
            Me.OnVendorNameChanging(value)
            Me.ReportPropertyChanging("VendorName")
            ' The True flag lets Nothing through; no trimming or length check is done here.
            Me._VendorName = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("VendorName")
            Me.OnVendorNameChanged
        End Set
    End Property
    Private _VendorName As String
Partial Private Sub OnVendorNameChanging(value As String)
End Sub
Partial Private Sub OnVendorNameChanged()
End Sub

'''<summary>
''' There are no comments for Property VendorCode in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property VendorCode() As String
        Get
            Return Me._VendorCode
        End Get
        Set(ByVal value As String)
            Me.OnVendorCodeChanging(value)
            Me.ReportPropertyChanging("VendorCode")
            ' Stored exactly as given, with no case change or uniqueness check, so as far as this
            ' class is concerned two vendors may hold the same code.
            Me._VendorCode = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("VendorCode")
            Me.OnVendorCodeChanged
        End Set
    End Property
    Private _VendorCode As String
Partial Private Sub OnVendorCodeChanging(value As String)
End Sub
Partial Private Sub OnVendorCodeChanged()
End Sub

'''<summary>
''' There are no comments for Property CustomerID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property CustomerID() As Integer
        Get
            Return Me._CustomerID
        End Get
        Set(ByVal value As Integer)
            Me.OnCustomerIDChanging(value)
            Me.ReportPropertyChanging("CustomerID")
            ' CustomerID is not nullable, so a vendor always carries some integer here; when never
            ' set, it reads 0 rather than Nothing.
            Me._CustomerID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CustomerID")
            Me.OnCustomerIDChanged
        End Set
    End Property
    Private _CustomerID As Integer
Partial Private Sub OnCustomerIDChanging(value As Integer)
End Sub
Partial Private Sub OnCustomerIDChanged()
End Sub

'''<summary>
''' There are no comments for Property PaymentType in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property PaymentType() As String
        Get
            Return Me._PaymentType
        End Get
        Set(ByVal value As String)
            Me.OnPaymentTypeChanging(value)
            Me.ReportPropertyChanging("PaymentType")
            ' Any string is accepted, because this class keeps no list of allowed payment types.
            Me._PaymentType = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("PaymentType")
            Me.OnPaymentTypeChanged
        End Set
    End Property
    Private _PaymentType As String
Partial Private Sub OnPaymentTypeChanging(value As String)
End Sub
Partial Private Sub OnPaymentTypeChanged()
End Sub

'''<summary>
''' There are no comments for Property Username in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set(ByVal value As String)
            Me.OnUsernameChanging(value)
            Me.ReportPropertyChanging("Username")
            ' Username and Password have independent setters, so assigning one never changes the
            ' other.
            Me._Username = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Username")
            Me.OnUsernameChanged
        End Set
    End Property
    Private _Username As String
Partial Private Sub OnUsernameChanging(value As String)
End Sub
Partial Private Sub OnUsernameChanged()
End Sub

'''<summary>
''' There are no comments for Property Password in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Password() As String
        Get
            Return Me._Password
        End Get
        Set(ByVal value As String)
            Me.OnPasswordChanging(value)
            Me.ReportPropertyChanging("Password")
            ' Like the other strings, the value passes through both partial hooks and
            ' SetValidValue with True, so Nothing is accepted.
            Me._Password = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Password")
            Me.OnPasswordChanged
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Nothing, so reading it before any assignment or load returns Nothing.
    ''' </summary>
    Private _Password As String
Partial Private Sub OnPasswordChanging(value As String)
End Sub
Partial Private Sub OnPasswordChanged()
End Sub

#End Region

End Class
