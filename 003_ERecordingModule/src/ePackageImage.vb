Option Explicit On
Option Infer Off
Imports System.Runtime.Serialization
Imports System.Data.Objects.DataClasses

'''<summary>
''' There are no comments for ERecordingModule.ePackageImage in the schema.
'''</summary>
<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="ePackageImage")>  _
<Serializable()> _
<DataContractAttribute(IsReference:=True)> _
Partial Public Class ePackageImage
    Inherits EntityObject
#Region "Factory Method"
'''<summary> 
'''Create a new ePackageImage object.
'''</summary>
'''<param name="id">Initial value of the ID property.</param>
'''<param name="ePackageID">Initial value of the ePackageID property.</param>
'''<param name="documentSequence">Initial value of the DocumentSequence property.</param>
'''<param name="imageType">Initial value of the ImageType property.</param>
'''<param name="image">Initial value of the Image property.</param>
    Public Shared Function CreateePackageImage(id As Integer, ePackageID As Integer, documentSequence As Integer, imageType As Integer, image As Byte()) As ePackageImage
        ' All five values are required. Image is the only reference type among them, and the
        ' setter passes it as non-nullable.
        Dim ePackageImage As ePackageImage = New ePackageImage()
        ePackageImage.ID = id
        ePackageImage.ePackageID = ePackageID
        ' DocumentSequence is required here. On ePackageRejections it is nullable, and on
        ' ePackageDocumentTax the nullable counterpart is DocSequence.
        ePackageImage.DocumentSequence = documentSequence
        ePackageImage.ImageType = imageType
        ePackageImage.Image = image
        Return ePackageImage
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
''' There are no comments for Property DocumentSequence in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property DocumentSequence() As Integer
        Get
            Return Me._DocumentSequence
        End Get
        Set(ByVal value As Integer)
            Me.OnDocumentSequenceChanging(value)
            Me.ReportPropertyChanging("DocumentSequence")
            Me._DocumentSequence = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DocumentSequence")
            Me.OnDocumentSequenceChanged
        End Set
    End Property
    Private _DocumentSequence As Integer
Partial Private Sub OnDocumentSequenceChanging(value As Integer)
End Sub
Partial Private Sub OnDocumentSequenceChanged()
End Sub

'''<summary>
''' There are no comments for Property ImageType in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property ImageType() As Integer
        Get
            Return Me._ImageType
        End Get
        Set(ByVal value As Integer)
            Me.OnImageTypeChanging(value)
            Me.ReportPropertyChanging("ImageType")
            Me._ImageType = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ImageType")
            Me.OnImageTypeChanged
        End Set
    End Property
    Private _ImageType As Integer
Partial Private Sub OnImageTypeChanging(value As Integer)
End Sub
Partial Private Sub OnImageTypeChanged()
End Sub

'''<summary>
''' There are no comments for Property Image in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    <DataMemberAttribute()>  _
    Public Property Image() As Byte()
        Get
            ' Unlike every other getter in these entities, Image is read through the
            ' framework's GetValidValue instead of returning the field directly.
            Return StructuralObject.GetValidValue(Me._Image)
        End Get
        Set(ByVal value As Byte())
            Me.OnImageChanging(value)
            Me.ReportPropertyChanging("Image")
            ' False marks Image as non-nullable, so the framework rejects Nothing instead of
            ' storing it. An empty array is not refused by this code.
            Me._Image = StructuralObject.SetValidValue(value, False)
            Me.ReportPropertyChanged("Image")
            Me.OnImageChanged
        End Set
    End Property
    Private _Image As Byte()
Partial Private Sub OnImageChanging(value As Byte())
End Sub
Partial Private Sub OnImageChanged()
End Sub

'''<summary>
''' There are no comments for Property packageAnnotationsLoaded in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property packageAnnotationsLoaded() As Global.System.Nullable(Of Boolean)
        Get
            ' This is a three-state flag. In VB, both "If img.packageAnnotationsLoaded Then"
            ' and the Not form treat Nothing as False. An unset value must be tested with Is
            ' Nothing.
            Return Me._packageAnnotationsLoaded
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.OnpackageAnnotationsLoadedChanging(value)
            Me.ReportPropertyChanging("packageAnnotationsLoaded")
            Me._packageAnnotationsLoaded = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("packageAnnotationsLoaded")
            Me.OnpackageAnnotationsLoadedChanged
        End Set
    End Property
    Private _packageAnnotationsLoaded As Global.System.Nullable(Of Boolean)
Partial Private Sub OnpackageAnnotationsLoadedChanging(value As Global.System.Nullable(Of Boolean))
End Sub
Partial Private Sub OnpackageAnnotationsLoadedChanged()
End Sub
#End Region
End Class
