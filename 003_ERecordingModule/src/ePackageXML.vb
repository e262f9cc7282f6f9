Option Explicit On
Option Infer Off
Imports System.Runtime.Serialization
Imports System.Data.Objects.DataClasses

'''<summary>
''' There are no comments for ERecordingModule.ePackageXML in the schema.
'''</summary>
<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="ePackageXML")>  _
<Serializable()> _
<DataContractAttribute(IsReference:=True)> _
Partial Public Class ePackageXML
    Inherits EntityObject
#Region "Factory Method"
'''<summary> 
'''Create a new ePackageXML object.
'''</summary>
'''<param name="id">Initial value of the ID property.</param>
'''<param name="ePackageID">Initial value of the ePackageID property.</param>
'''<param name="fullXML">Initial value of the FullXML property.</param>
    Public Shared Function CreateePackageXML(id As Integer, ePackageID As Integer, fullXML As String) As ePackageXML
        ' All three values are required. FullXML is set as non-nullable, so a Nothing fullXML
        ' is rejected when the property is assigned.
        Dim ePackageXML As ePackageXML = New ePackageXML()
        ePackageXML.ID = id
        ePackageXML.ePackageID = ePackageID
        ePackageXML.FullXML = fullXML
        Return ePackageXML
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
            ' This equality check guards the key only. Reassigning the same ID reports
            ' nothing.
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
Partial Private Sub OnIDChanging(value As Integer)
End Sub
Partial Private Sub OnIDChanged()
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
Partial Private Sub OnePackageIDChanging(value As Integer)
End Sub
Partial Private Sub OnePackageIDChanged()
End Sub

'''<summary>
''' There are no comments for Property FullXML in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property FullXML() As String
        Get
            Return Me._FullXML
        End Get
        Set(ByVal value As String)
            Me.OnFullXMLChanging(value)
            Me.ReportPropertyChanging("FullXML")
            ' False marks FullXML as non-nullable. The text is stored as given: this class
            ' does not parse or check it, and an empty string passes.
            Me._FullXML = StructuralObject.SetValidValue(value, False)
            Me.ReportPropertyChanged("FullXML")
            Me.OnFullXMLChanged
        End Set
    End Property
    Private _FullXML As String
Partial Private Sub OnFullXMLChanging(value As String)
End Sub
Partial Private Sub OnFullXMLChanged()
End Sub
#End Region
End Class
