' Holds one ePackageDocumentTax row for Entity Framework: the key ID plus eight nullable values,
' three integers and five decimals, which the framework loads, tracks and saves. Every setter
' takes the same path. It calls a partial Changing hook, then calls ReportPropertyChanging so the
' inherited change tracker can capture the old value. It then writes the field, calls
' ReportPropertyChanged, and finishes with a partial Changed hook. The DataContract attribute with
' IsReference keeps shared object graphs intact under DataContractSerializer. Only ID forms the
' entity key.
Option Explicit On
Option Infer Off
Imports System.Runtime.Serialization
Imports System.Data.Objects.DataClasses

'''<summary>
''' There are no comments for ERecordingModule.ePackageDocumentTax in the schema.
'''</summary>
<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="ePackageDocumentTax")> _
<Serializable()> _
<DataContractAttribute(IsReference:=true)>  _
Partial Public Class ePackageDocumentTax
    Inherits System.Data.Objects.DataClasses.EntityObject
#Region "Factory Method"
'''<summary> 
'''Create a new ePackageDocumentTax object.
'''</summary>
'''<param name="id">Initial value of the ID property.</param>
    Public Shared Function CreateePackageDocumentTax(id As Integer) As ePackageDocumentTax
        ' The new instance is detached and every nullable value is Nothing. Only the key is filled
        ' in, so any other value must be assigned before the entity is added to a context.
        Dim ePackageDocumentTax As ePackageDocumentTax = New ePackageDocumentTax()
        ' Goes through the property setter, so the hooks run. With id = 0 the guard sees the
        ' default 0 and skips them, while id = 7 fires the full notification sequence.
        ePackageDocumentTax.ID = id
        Return ePackageDocumentTax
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
            ' Assigning the current key again does nothing. This matters because Entity Framework
            ' throws when the key of an entity it is tracking is reported as changing, and
            ' reassigning an equal key would otherwise do that.
            If (Me._ID <> value) Then
                ' Runs before anything is reported, so an implementation of this partial hook can
                ' throw to reject the value and leave both the field and the tracker untouched.
                Me.OnIDChanging(value)
                ' Must come before the field write, because the tracker reads the old value here
                ' and keeps it as the original.
                Me.ReportPropertyChanging("ID")
                ' For a plain Integer, SetValidValue returns the value unchanged, so the key has
                ' no range or sign check.
                Me._ID = StructuralObject.SetValidValue(value)
                ' Comes after the write, so the tracker records the new value and PropertyChanged
                ' listeners read the updated ID.
                Me.ReportPropertyChanged("ID")
                ' Runs last, so an implementation of this hook sees the stored value.
                Me.OnIDChanged
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0 until set, which is the value the guard compares against on a fresh instance.
    ''' </summary>
    Private _ID As Integer
Partial Private Sub OnIDChanging(value As Integer)
End Sub
Partial Private Sub OnIDChanged()
End Sub

'''<summary>
''' There are no comments for Property ePackageID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property ePackageID() As Global.System.Nullable(Of Integer)
        Get
            ' Returns Nothing when no package is linked, so callers check HasValue before reading
            ' Value.
            Return Me._ePackageID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' Unlike ID, there is no equality guard here, so assigning the same value still runs
            ' both hooks and reports a change.
            Me.OnePackageIDChanging(value)
            Me.ReportPropertyChanging("ePackageID")
            ' Nothing is accepted and stored as is, because SetValidValue passes nullable values
            ' through.
            Me._ePackageID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ePackageID")
            Me.OnePackageIDChanged
        End Set
    End Property
    Private _ePackageID As Global.System.Nullable(Of Integer)
Partial Private Sub OnePackageIDChanging(value As Global.System.Nullable(Of Integer))
End Sub
Partial Private Sub OnePackageIDChanged()
End Sub

'''<summary>
''' There are no comments for Property DocSequence in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property DocSequence() As Global.System.Nullable(Of Integer)
        Get
            Return Me._DocSequence
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.OnDocSequenceChanging(value)
            Me.ReportPropertyChanging("DocSequence")
            ' Any integer is stored, including zero and negatives; no range check is applied.
            Me._DocSequence = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DocSequence")
            Me.OnDocSequenceChanged
        End Set
    End Property
    Private _DocSequence As Global.System.Nullable(Of Integer)
Partial Private Sub OnDocSequenceChanging(value As Global.System.Nullable(Of Integer))
End Sub
Partial Private Sub OnDocSequenceChanged()
End Sub

'''<summary>
''' There are no comments for Property DocID in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property DocID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._DocID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.OnDocIDChanging(value)
            Me.ReportPropertyChanging("DocID")
            ' Stored on its own, with nothing here checking that it agrees with ePackageID or
            ' DocSequence.
            Me._DocID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DocID")
            Me.OnDocIDChanged
        End Set
    End Property
    Private _DocID As Global.System.Nullable(Of Integer)
Partial Private Sub OnDocIDChanging(value As Global.System.Nullable(Of Integer))
End Sub
Partial Private Sub OnDocIDChanged()
End Sub

'''<summary>
''' There are no comments for Property Consideration in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property Consideration() As Global.System.Nullable(Of Decimal)
        Get
            Return Me._Consideration
        End Get
        Set(ByVal value As Global.System.Nullable(Of Decimal))
            Me.OnConsiderationChanging(value)
            Me.ReportPropertyChanging("Consideration")
            ' The setter does no rounding: 1500.555 is stored and read back as 1500.555.
            Me._Consideration = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Consideration")
            Me.OnConsiderationChanged
        End Set
    End Property
    Private _Consideration As Global.System.Nullable(Of Decimal)
Partial Private Sub OnConsiderationChanging(value As Global.System.Nullable(Of Decimal))
End Sub
Partial Private Sub OnConsiderationChanged()
End Sub

'''<summary>
''' There are no comments for Property MortgageConsideration in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property MortgageConsideration() As Global.System.Nullable(Of Decimal)
        Get
            Return Me._MortgageConsideration
        End Get
        Set(ByVal value As Global.System.Nullable(Of Decimal))
            Me.OnMortgageConsiderationChanging(value)
            Me.ReportPropertyChanging("MortgageConsideration")
            ' Not derived from Consideration. Each decimal is set separately, so changing one
            ' never updates another.
            Me._MortgageConsideration = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("MortgageConsideration")
            Me.OnMortgageConsiderationChanged
        End Set
    End Property
    Private _MortgageConsideration As Global.System.Nullable(Of Decimal)
Partial Private Sub OnMortgageConsiderationChanging(value As Global.System.Nullable(Of Decimal))
End Sub
Partial Private Sub OnMortgageConsiderationChanged()
End Sub

'''<summary>
''' There are no comments for Property DeedTax in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property DeedTax() As Global.System.Nullable(Of Decimal)
        Get
            Return Me._DeedTax
        End Get
        Set(ByVal value As Global.System.Nullable(Of Decimal))
            Me.OnDeedTaxChanging(value)
            Me.ReportPropertyChanging("DeedTax")
            ' Nothing in this class computes this amount; it holds whatever the caller assigns,
            ' including Nothing.
            Me._DeedTax = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DeedTax")
            Me.OnDeedTaxChanged
        End Set
    End Property
    Private _DeedTax As Global.System.Nullable(Of Decimal)
Partial Private Sub OnDeedTaxChanging(value As Global.System.Nullable(Of Decimal))
End Sub
Partial Private Sub OnDeedTaxChanged()
End Sub

'''<summary>
''' There are no comments for Property MortgageTax in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property MortgageTax() As Global.System.Nullable(Of Decimal)
        Get
            Return Me._MortgageTax
        End Get
        Set(ByVal value As Global.System.Nullable(Of Decimal))
            Me.OnMortgageTaxChanging(value)
            Me.ReportPropertyChanging("MortgageTax")
            ' Reassigning the same amount, such as 25.00 over 25.00, still calls
            ' ReportPropertyChanged and so still notifies the tracker.
            Me._MortgageTax = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("MortgageTax")
            Me.OnMortgageTaxChanged
        End Set
    End Property
    Private _MortgageTax As Global.System.Nullable(Of Decimal)
Partial Private Sub OnMortgageTaxChanging(value As Global.System.Nullable(Of Decimal))
End Sub
Partial Private Sub OnMortgageTaxChanged()
End Sub

'''<summary>
''' There are no comments for Property PublicTrustTax in the schema.
'''</summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    <DataMemberAttribute()>  _
    Public Property PublicTrustTax() As Global.System.Nullable(Of Decimal)
        Get
            Return Me._PublicTrustTax
        End Get
        Set(ByVal value As Global.System.Nullable(Of Decimal))
            Me.OnPublicTrustTaxChanging(value)
            Me.ReportPropertyChanging("PublicTrustTax")
            ' Negative amounts are accepted too, because SetValidValue checks only nullability,
            ' not sign or range.
            Me._PublicTrustTax = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("PublicTrustTax")
            Me.OnPublicTrustTaxChanged
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing and stays so until assigned or loaded.
    ''' </summary>
    Private _PublicTrustTax As Global.System.Nullable(Of Decimal)
Partial Private Sub OnPublicTrustTaxChanging(value As Global.System.Nullable(Of Decimal))
End Sub
Partial Private Sub OnPublicTrustTaxChanged()
End Sub
#End Region
End Class
