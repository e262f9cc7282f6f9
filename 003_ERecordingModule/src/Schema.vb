' Defines the entity classes FeeInput, FeeItem, FeeStructure and Image, each tied to one entity
' type of the eRecordingModel model by its EdmEntityType attribute and given change tracking by
' inheriting EntityObject. Every property setter takes the same three steps: it reports the coming
' change by property name, stores the value through StructuralObject.SetValidValue, and then
' reports the finished change, so an object context tracking the instance can record original and
' current values. Key setters skip all three steps when the new value equals the stored one. Each
' class ends with a Shared Create method that builds a detached instance with its key and any
' non-nullable scalar set. DataContract with IsReference:=true makes WCF serialization keep object
' identity, so one instance reached twice is written once.
Imports System.Runtime.Serialization
Imports System.Data.Objects.DataClasses

<Serializable(),  _
 DataContractAttribute(IsReference:=true), _
 Data.Objects.DataClasses.EdmEntityType(NamespaceName:="eRecordingModel", Name:="FeeInput")>  _
Partial Public Class FeeInput
    Inherits Global.System.Data.Objects.DataClasses.EntityObject
    ''' <summary>
    ''' Backing field for the entity key; it starts at 0 until a setter or CreateFeeInput assigns
    ''' it.
    ''' </summary>
    Private _FeeInputID As Integer
    ''' <summary>
    ''' EntityKeyProperty:=true makes this the identity the context uses to find and attach the row,
    ''' and IsNullable:=false matches the Integer type, which cannot hold Nothing.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=true, IsNullable:=false), DataMember()>  _
    Public Property FeeInputID() As Integer
        Get
            Return Me._FeeInputID
        End Get
        Set
            ' Assigning the same key again is a no-op, so no change is reported; for an entity the
            ' context already tracks, the framework rejects reported changes to key properties,
            ' and this guard keeps an equal reassignment from reaching that check.
            If (Me._FeeInputID <> value) Then
                ' The string passed must match the property name declared in the model, since the
                ' change tracker uses it to look up the member; the same holds for each
                ' ReportPropertyChanging and ReportPropertyChanged call below.
                Me.ReportPropertyChanging("FeeInputID")
                ' For a plain Integer, SetValidValue returns the value as given, so the assignment
                ' stores it unchanged.
                Me._FeeInputID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("FeeInputID")
            End If
        End Set
    End Property
    Private _Name As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set
            ' Unlike the key, non-key setters report a change on every assignment, even when the
            ' new value equals the old one.
            Me.ReportPropertyChanging("Name")
            ' Passing True as the second argument lets Nothing through; with False, SetValidValue
            ' would throw a ConstraintException on Nothing, so this flag must agree with
            ' IsNullable:=true in the attribute above.
            Me._Name = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("Name")
        End Set
    End Property
    Private _Code As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property Code() As String
        Get
            Return Me._Code
        End Get
        Set
            Me.ReportPropertyChanging("Code")
            ' Same pattern as Name: Nothing is accepted and stored as is, and no trimming or
            ' length check happens here.
            Me._Code = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("Code")
        End Set
    End Property
    Private _Type As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property Type() As String
        Get
            Return Me._Type
        End Get
        Set
            Me.ReportPropertyChanging("Type")
            Me._Type = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("Type")
        End Set
    End Property
    Private _InternalType As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property InternalType() As String
        Get
            Return Me._InternalType
        End Get
        Set
            Me.ReportPropertyChanging("InternalType")
            Me._InternalType = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("InternalType")
        End Set
    End Property
    ''' <summary>
    ''' Nullable(Of Integer) lets the column be absent; Nothing passes through SetValidValue and is
    ''' stored as Nothing rather than 0.
    ''' </summary>
    Private _SortOrder As Global.System.Nullable(Of Integer)
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property SortOrder() As Global.System.Nullable(Of Integer)
        Get
            Return Me._SortOrder
        End Get
        Set
            Me.ReportPropertyChanging("SortOrder")
            Me._SortOrder = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SortOrder")
        End Set
    End Property
    Private _MaxLength As Global.System.Nullable(Of Integer)
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property MaxLength() As Global.System.Nullable(Of Integer)
        Get
            Return Me._MaxLength
        End Get
        Set
            Me.ReportPropertyChanging("MaxLength")
            ' No range check is made here, so a negative or zero MaxLength is stored as given.
            Me._MaxLength = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("MaxLength")
        End Set
    End Property
    Private _CustomFieldID As Global.System.Nullable(Of Integer)
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property CustomFieldID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._CustomFieldID
        End Get
        Set
            Me.ReportPropertyChanging("CustomFieldID")
            ' Stored as an independent nullable integer; this class declares no navigation
            ' property that links it to another entity.
            Me._CustomFieldID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CustomFieldID")
        End Set
    End Property
    Private _LookupGroup As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property LookupGroup() As String
        Get
            Return Me._LookupGroup
        End Get
        Set
            Me.ReportPropertyChanging("LookupGroup")
            ' Strings in this class are kept exactly as assigned, including empty strings, since
            ' only null handling is controlled by the flag.
            Me._LookupGroup = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("LookupGroup")
        End Set
    End Property
    Private _PRIAName As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property PRIAName() As String
        Get
            Return Me._PRIAName
        End Get
        Set
            Me.ReportPropertyChanging("PRIAName")
            ' PRIAName follows the same nullable string pattern as the other text properties.
            Me._PRIAName = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("PRIAName")
        End Set
    End Property

    ''' <summary>
    ''' Factory for a new detached FeeInput: only the key is set, so CreateFeeInput(7) yields
    ''' FeeInputID 7 with every string and nullable integer still Nothing.
    ''' </summary>
    Public Shared Function CreateFeeInput(ByVal feeInputID As Integer) As FeeInput
        Dim newFeeInput As New FeeInput
        ' Going through the property rather than the field runs the key setter, whose equality
        ' guard skips reporting when the argument is 0, the field's default.
        newFeeInput.FeeInputID = feeInputID
        Return newFeeInput
    End Function
End Class

<Serializable(),  _
 DataContractAttribute(IsReference:=true), _
 Data.Objects.DataClasses.EdmEntityType(NamespaceName:="eRecordingModel", Name:="FeeItem")>  _
Partial Public Class FeeItem
    Inherits Global.System.Data.Objects.DataClasses.EntityObject
    Private _FeeItemID As Integer
    <EdmScalarProperty(EntityKeyProperty:=true, IsNullable:=false), DataMember()>  _
    Public Property FeeItemID() As Integer
        Get
            Return Me._FeeItemID
        End Get
        Set
            ' Same guard as the other key setters: an equal value skips change reporting entirely.
            If (Me._FeeItemID <> value) Then
                Me.ReportPropertyChanging("FeeItemID")
                Me._FeeItemID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("FeeItemID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike FeeStructure's own key, this FeeStructureID is nullable, so a FeeItem may carry no
    ''' value here.
    ''' </summary>
    Private _FeeStructureID As Global.System.Nullable(Of Integer)
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property FeeStructureID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._FeeStructureID
        End Get
        Set
            Me.ReportPropertyChanging("FeeStructureID")
            Me._FeeStructureID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("FeeStructureID")
        End Set
    End Property
    Private _AccountID As Global.System.Nullable(Of Integer)
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property AccountID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._AccountID
        End Get
        Set
            Me.ReportPropertyChanging("AccountID")
            Me._AccountID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("AccountID")
        End Set
    End Property
    Private _Name As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set
            Me.ReportPropertyChanging("Name")
            Me._Name = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("Name")
        End Set
    End Property
    Private _Formula As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property Formula() As String
        Get
            Return Me._Formula
        End Get
        Set
            Me.ReportPropertyChanging("Formula")
            ' Formula is held as plain text; nothing in this class parses or evaluates it.
            Me._Formula = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("Formula")
        End Set
    End Property
    ''' <summary>
    ''' Non-nullable Boolean, so an instance built with New and never assigned holds False.
    ''' </summary>
    Private _Active As Boolean
    ''' <summary>
    ''' IsNullable:=false here matches the Boolean type, which is why CreateFeeItem must take a
    ''' value for it.
    ''' </summary>
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=false), DataMember()> _
    Public Property Active() As Boolean
        Get
            Return Me._Active
        End Get
        Set(ByVal value As Boolean)
            Me.ReportPropertyChanging("Active")
            ' Changes are reported on every assignment, so setting Active to its current value
            ' still passes through the tracker.
            Me._Active = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Active")
        End Set
    End Property
    Private _LabelCode As String
    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True), DataMember()> _
    Public Property LabelCode() As String
        Get
            Return Me._LabelCode
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("LabelCode")
            ' Same nullable string handling as Name and Formula.
            Me._LabelCode = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("LabelCode")
        End Set
    End Property


    ''' <summary>
    ''' Takes both the key and Active because those are the two non-nullable scalars;
    ''' CreateFeeItem(5, True) yields FeeItemID 5, Active True, and Nothing for every other
    ''' property.
    ''' </summary>
    Public Shared Function CreateFeeItem(ByVal feeItemID As Integer, ByVal active As Boolean) As FeeItem
        Dim newFeeItem As New FeeItem
        newFeeItem.FeeItemID = feeItemID
        ' Assigned through the property, so the change notifications run even on this fresh,
        ' untracked instance.
        newFeeItem.Active = active
        Return newFeeItem
    End Function
End Class

<Serializable(),  _
 DataContractAttribute(isReference:=true), _
 Data.Objects.DataClasses.EdmEntityType(NamespaceName:="eRecordingModel", Name:="FeeStructure")>  _
Partial Public Class FeeStructure
    Inherits Global.System.Data.Objects.DataClasses.EntityObject
    Private _FeeStructureID As Integer
    <EdmScalarProperty(EntityKeyProperty:=true, IsNullable:=false), DataMember()> _
    Public Property FeeStructureID() As Integer
        Get
            Return Me._FeeStructureID
        End Get
        Set
            ' Key guard: reassigning the current FeeStructureID reports nothing.
            If (Me._FeeStructureID <> value) Then
                Me.ReportPropertyChanging("FeeStructureID")
                Me._FeeStructureID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("FeeStructureID")
            End If
        End Set
    End Property
    Private _Name As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()> _
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set
            Me.ReportPropertyChanging("Name")
            Me._Name = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("Name")
        End Set
    End Property
    ''' <summary>
    ''' Nullable(Of Boolean) gives three states, True, False or Nothing, unlike the plain Boolean
    ''' Active on FeeItem.
    ''' </summary>
    Private _Active As Global.System.Nullable(Of Boolean)
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()> _
    Public Property [Active]() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Active
        End Get
        Set
            ' The name "Active" is reported without brackets, since the brackets on the property
            ' declaration only escape the identifier.
            Me.ReportPropertyChanging("Active")
            Me._Active = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Active")
        End Set
    End Property

    ''' <summary>
    ''' Sets only the key, so Active stays Nothing rather than False on a new FeeStructure.
    ''' </summary>
    Public Shared Function CreateFeeStructure(ByVal feeStructureID As Integer) As FeeStructure
        Dim newFeeStructure As New FeeStructure
        newFeeStructure.FeeStructureID = feeStructureID
        Return newFeeStructure
    End Function
End Class

<Serializable(),  _
 DataContractAttribute(IsReference:=true),  _
 Data.Objects.DataClasses.EdmEntityType(NamespaceName:="eRecordingModel", Name:="Image")>  _
Partial Public Class Image
    Inherits Global.System.Data.Objects.DataClasses.EntityObject
    Private _ImageID As Integer
    <EdmScalarProperty(EntityKeyProperty:=true, IsNullable:=false), DataMember()>  _
    Public Property ImageID() As Integer
        Get
            Return Me._ImageID
        End Get
        Set
            ' Same key guard as the other classes: an equal ImageID skips change reporting.
            If (Me._ImageID <> value) Then
                Me.ReportPropertyChanging("ImageID")
                Me._ImageID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ImageID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable reference by number only; no relationship to another entity is declared in this
    ''' class.
    ''' </summary>
    Private _DocID As Global.System.Nullable(Of Integer)
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property DocID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._DocID
        End Get
        Set
            Me.ReportPropertyChanging("DocID")
            Me._DocID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DocID")
        End Set
    End Property
    Private _RelativePath As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property RelativePath() As String
        Get
            Return Me._RelativePath
        End Get
        Set
            Me.ReportPropertyChanging("RelativePath")
            ' RelativePath and Filename are stored as separate strings; nothing here combines them
            ' or checks that they form a valid path.
            Me._RelativePath = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("RelativePath")
        End Set
    End Property
    Private _Filename As String
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property Filename() As String
        Get
            Return Me._Filename
        End Get
        Set
            Me.ReportPropertyChanging("Filename")
            Me._Filename = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("Filename")
        End Set
    End Property
    Private _PageNumber As Global.System.Nullable(Of Integer)
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property PageNumber() As Global.System.Nullable(Of Integer)
        Get
            Return Me._PageNumber
        End Get
        Set
            Me.ReportPropertyChanging("PageNumber")
            ' Any integer, including 0 or a negative number, is stored as given; Nothing means no
            ' page number is held.
            Me._PageNumber = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("PageNumber")
        End Set
    End Property
    Private _ImageTypeID As Global.System.Nullable(Of Integer)
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property ImageTypeID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._ImageTypeID
        End Get
        Set
            Me.ReportPropertyChanging("ImageTypeID")
            Me._ImageTypeID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ImageTypeID")
        End Set
    End Property
    Private _LastModified As Global.System.Nullable(Of Date)
    <EdmScalarProperty(EntityKeyProperty:=false, IsNullable:=true), DataMember()>  _
    Public Property LastModified() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastModified
        End Get
        Set
            Me.ReportPropertyChanging("LastModified")
            ' LastModified is set only when assigned; the other setters in this class do not
            ' update it.
            Me._LastModified = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastModified")
        End Set
    End Property

    ''' <summary>
    ''' Creates a detached Image with only ImageID set, so CreateImage(12) leaves DocID, paths, page
    ''' number, type and LastModified as Nothing.
    ''' </summary>
    Public Shared Function CreateImage(ByVal imageID As Integer) As Image
        Dim newImage As New Image
        newImage.ImageID = imageID
        Return newImage
    End Function
End Class
