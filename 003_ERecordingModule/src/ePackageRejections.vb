Option Explicit On
Option Infer Off
Imports System.Runtime.Serialization
Imports System.Data.Objects.DataClasses

'''<summary>
''' There are no comments for ERecordingModule.ePackageRejections in the schema.
'''</summary>
<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="ePackageRejections")>  _
<Serializable()> _
<DataContractAttribute(IsReference:=True)> _
Partial Public Class ePackageRejections
    Inherits EntityObject
#Region "Factory Method"
'''<summary> 
'''Create a new ePackageRejections object.
'''</summary>
'''<param name="id">Initial value of the ID property.</param>
'''<param name="ePackageID">Initial value of the ePackageID property.</param>
'''<param name="eRejectionReasonID">Initial value of the eRejectionReasonID property.</param>
    Public Shared Function CreateePackageRejections(id As Integer, ePackageID As Integer, eRejectionReasonID As Integer) As ePackageRejections
        ' A rejection requires a package and a reason. eRejectionText and DocumentSequence
        ' stay Nothing unless set afterwards.
        Dim ePackageRejections As ePackageRejections = New ePackageRejections()
        ePackageRejections.ID = id
        ePackageRejections.ePackageID = ePackageID
        ' This value has the same type as eRejectionReason.eRejectionReasonID. Nothing in this
        ' class checks that a matching reason exists.
        ePackageRejections.eRejectionReasonID = eRejectionReasonID
        Return ePackageRejections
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
''' There are no comments for Property eRejectionReasonID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property eRejectionReasonID() As Integer
        Get
            Return Me._eRejectionReasonID
        End Get
        Set(ByVal value As Integer)
            ' The hook name is On followed by eRejectionReasonID, which gives
            ' OneRejectionReasonID. Renaming the property means renaming both hooks and both
            ' calls.
            Me.OneRejectionReasonIDChanging(value)
            Me.ReportPropertyChanging("eRejectionReasonID")
            Me._eRejectionReasonID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("eRejectionReasonID")
            Me.OneRejectionReasonIDChanged
        End Set
    End Property
    Private _eRejectionReasonID As Integer
Partial Private Sub OneRejectionReasonIDChanging(value As Integer)
End Sub
Partial Private Sub OneRejectionReasonIDChanged()
End Sub

'''<summary>
''' There are no comments for Property eRejectionText in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property eRejectionText() As String
        Get
            Return Me._eRejectionText
        End Get
        Set(ByVal value As String)
            Me.OneRejectionTextChanging(value)
            Me.ReportPropertyChanging("eRejectionText")
            ' True marks the text as nullable, so a rejection may carry no free text.
            Me._eRejectionText = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("eRejectionText")
            Me.OneRejectionTextChanged
        End Set
    End Property
    Private _eRejectionText As String
Partial Private Sub OneRejectionTextChanging(value As String)
End Sub
Partial Private Sub OneRejectionTextChanged()
End Sub

'''<summary>
''' There are no comments for Property DocumentSequence in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property DocumentSequence() As Global.System.Nullable(Of Integer)
        Get
            Return Me._DocumentSequence
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.OnDocumentSequenceChanging(value)
            Me.ReportPropertyChanging("DocumentSequence")
            ' This is nullable here, unlike ePackageImage.DocumentSequence, and Nothing is
            ' stored as is.
            Me._DocumentSequence = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DocumentSequence")
            Me.OnDocumentSequenceChanged
        End Set
    End Property
    Private _DocumentSequence As Global.System.Nullable(Of Integer)
Partial Private Sub OnDocumentSequenceChanging(value As Global.System.Nullable(Of Integer))
End Sub
Partial Private Sub OnDocumentSequenceChanged()
End Sub
#End Region
End Class
