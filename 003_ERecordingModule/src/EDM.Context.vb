Imports System.Data.EntityClient
Imports System.Data.Metadata.Edm
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports System.Data.Objects.SqlClient

''' <summary>
''' One recorded document, mapped to the Document entity of eRecordingModel. IsReference:=true makes
''' the data contract serializer write each instance once and refer back to it by id. A graph that
''' reaches the same Document twice keeps one shared object after a round trip, and cycles do not
''' recurse.
''' </summary>
<System.Serializable(),  _
 System.Runtime.Serialization.DataContractAttribute(IsReference:=true),  _
 System.Data.Objects.DataClasses.EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="Document")>  _
Public Class Document
    Inherits System.Data.Objects.DataClasses.EntityObject
    
    '''<summary>
    ''' Create a new Document object.
    '''</summary>
    '''<param name="docID">Initial value of the DocID property.</param>
    '''<param name="receiptID">Initial value of the ReceiptID property.</param>
    '''<param name="affectsCash">Initial value of the AffectsCash property.</param>
    Public Shared Function CreateDocument(ByVal docID As Integer, ByVal receiptID As Integer, ByVal affectsCash As Global.System.Boolean) As Document
        ' Only the columns that cannot be null are set here; every nullable property stays
        ' Nothing. The new object belongs to no context yet, so setting the key is not a key
        ' change on a tracked entity.
        Dim newDocument As Document = New Document()
        newDocument.DocID = docID
        newDocument.ReceiptID = receiptID
        ' AffectsCash is a non-nullable Boolean. Leaving it unset would store False rather than an
        ' unknown value, which is why the factory takes it explicitly.
        newDocument.AffectsCash = affectsCash
        Return newDocument
    End Function

    '''<summary>
    '''There are no comments for Property DocID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    Public Property DocID() As Integer
        Get
            Return Me._DocID
        End Get
        Set(ByVal value As Integer)
            ' A key property of an entity that a context tracks cannot be changed once attached;
            ' Entity Framework throws on the change report. This guard turns reassigning the same
            ' key into a no-op, so code that copies values onto an attached object with an equal
            ' key does not throw.
            If (Me._DocID <> value) Then
                ' The changing report must come before the field is written and the changed report
                ' after it. The context reads the old value between the two, so reversing them or
                ' writing the field outside the pair loses the original value used for the update.
                Me.ReportPropertyChanging("DocID")
                ' For a value type SetValidValue returns the value unchanged. It is kept so every
                ' setter follows the same pattern.
                Me._DocID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("DocID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds 0 until assigned, so a Document built with New rather than CreateDocument has key 0.
    ''' </summary>
    Private _DocID As Integer

    '''<summary>
    '''There are no comments for Property DocNumber in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property DocNumber() As String
        Get
            Return Me._DocNumber
        End Get
        Set(ByVal value As String)
            ' Non-key setters have no equality check. Assigning the value the property already
            ' holds still sends the changing and changed pair to the context. The name string must
            ' match the mapped property name exactly, or the report fails; rename both together.
            Me.ReportPropertyChanging("DocNumber")
            ' The true flag lets Nothing through, matching IsNullable:=true. Nothing and an empty
            ' string stay distinct values.
            Me._DocNumber = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("DocNumber")
        End Set
    End Property
    Private _DocNumber As String

    '''<summary>
    '''There are no comments for Property DepartmentID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property DepartmentID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._DepartmentID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("DepartmentID")
            Me._DepartmentID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DepartmentID")
        End Set
    End Property
    Private _DepartmentID As Global.System.Nullable(Of Integer)

    '''<summary>
    '''There are no comments for Property DocumentDate in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property DocumentDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._DocumentDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("DocumentDate")
            ' Nothing means no date is stored. The Date value is stored as given, with no time
            ' zone conversion here.
            Me._DocumentDate = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DocumentDate")
        End Set
    End Property
    Private _DocumentDate As Global.System.Nullable(Of Date)

    '''<summary>
    '''There are no comments for Property RecordDateTime in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property RecordDateTime() As Global.System.Nullable(Of Date)
        Get
            Return Me._RecordDateTime
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("RecordDateTime")
            Me._RecordDateTime = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("RecordDateTime")
        End Set
    End Property
    Private _RecordDateTime As Global.System.Nullable(Of Date)

    '''<summary>
    '''There are no comments for Property CustomerID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property CustomerID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._CustomerID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("CustomerID")
            Me._CustomerID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CustomerID")
        End Set
    End Property
    Private _CustomerID As Global.System.Nullable(Of Integer)

    '''<summary>
    '''There are no comments for Property ReceiptID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    Public Property ReceiptID() As Integer
        Get
            Return Me._ReceiptID
        End Get
        Set(ByVal value As Integer)
            ' Required integer. On a Document made with New and never assigned it is 0.
            Me.ReportPropertyChanging("ReceiptID")
            Me._ReceiptID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ReceiptID")
        End Set
    End Property
    Private _ReceiptID As Integer

    '''<summary>
    '''There are no comments for Property ReceivedFrom in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ReceivedFrom() As String
        Get
            Return Me._ReceivedFrom
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ReceivedFrom")
            Me._ReceivedFrom = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ReceivedFrom")
        End Set
    End Property
    Private _ReceivedFrom As String

    '''<summary>
    '''There are no comments for Property ReturnTo in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ReturnTo() As String
        Get
            Return Me._ReturnTo
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ReturnTo")
            Me._ReturnTo = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ReturnTo")
        End Set
    End Property
    Private _ReturnTo As String

    '''<summary>
    '''There are no comments for Property ReturnAdd1 in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ReturnAdd1() As String
        Get
            Return Me._ReturnAdd1
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ReturnAdd1")
            Me._ReturnAdd1 = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ReturnAdd1")
        End Set
    End Property
    Private _ReturnAdd1 As String

    '''<summary>
    '''There are no comments for Property ReturnAdd2 in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ReturnAdd2() As String
        Get
            Return Me._ReturnAdd2
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ReturnAdd2")
            Me._ReturnAdd2 = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ReturnAdd2")
        End Set
    End Property
    Private _ReturnAdd2 As String

    '''<summary>
    '''There are no comments for Property ReturnCity in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ReturnCity() As String
        Get
            Return Me._ReturnCity
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ReturnCity")
            Me._ReturnCity = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ReturnCity")
        End Set
    End Property
    Private _ReturnCity As String

    '''<summary>
    '''There are no comments for Property ReturnState in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ReturnState() As String
        Get
            Return Me._ReturnState
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ReturnState")
            Me._ReturnState = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ReturnState")
        End Set
    End Property
    Private _ReturnState As String

    '''<summary>
    '''There are no comments for Property ReturnZip in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ReturnZip() As String
        Get
            Return Me._ReturnZip
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ReturnZip")
            Me._ReturnZip = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ReturnZip")
        End Set
    End Property
    Private _ReturnZip As String

    '''<summary>
    '''There are no comments for Property DateReturned in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property DateReturned() As Global.System.Nullable(Of Date)
        Get
            Return Me._DateReturned
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("DateReturned")
            ' Nothing here means no return date is stored.
            Me._DateReturned = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateReturned")
        End Set
    End Property
    Private _DateReturned As Global.System.Nullable(Of Date)

    '''<summary>
    '''There are no comments for Property Pages in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property Pages() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Pages
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Pages")
            ' Nothing means no page count is stored, which differs from 0.
            Me._Pages = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Pages")
        End Set
    End Property
    Private _Pages As Global.System.Nullable(Of Integer)

    '''<summary>
    '''There are no comments for Property Paid in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property Paid() As Global.System.Nullable(Of Decimal)
        Get
            Return Me._Paid
        End Get
        Set(ByVal value As Global.System.Nullable(Of Decimal))
            Me.ReportPropertyChanging("Paid")
            ' Nothing and 0D are different stored values; totals that add Paid must handle
            ' Nothing.
            Me._Paid = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Paid")
        End Set
    End Property
    Private _Paid As Global.System.Nullable(Of Decimal)

    '''<summary>
    '''There are no comments for Property Notes in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property Notes() As String
        Get
            Return Me._Notes
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("Notes")
            Me._Notes = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("Notes")
        End Set
    End Property
    Private _Notes As String

    '''<summary>
    '''There are no comments for Property Consideration in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property Consideration() As Global.System.Nullable(Of Decimal)
        Get
            Return Me._Consideration
        End Get
        Set(ByVal value As Global.System.Nullable(Of Decimal))
            Me.ReportPropertyChanging("Consideration")
            ' Nothing here is not the same as a zero consideration.
            Me._Consideration = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Consideration")
        End Set
    End Property
    Private _Consideration As Global.System.Nullable(Of Decimal)

    '''<summary>
    '''There are no comments for Property UCCDesc in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property UCCDesc() As String
        Get
            Return Me._UCCDesc
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("UCCDesc")
            Me._UCCDesc = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("UCCDesc")
        End Set
    End Property
    Private _UCCDesc As String

    '''<summary>
    '''There are no comments for Property ReleasedBy in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ReleasedBy() As String
        Get
            Return Me._ReleasedBy
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ReleasedBy")
            Me._ReleasedBy = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ReleasedBy")
        End Set
    End Property
    Private _ReleasedBy As String

    '''<summary>
    '''There are no comments for Property FileNumber in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property FileNumber() As String
        Get
            Return Me._FileNumber
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("FileNumber")
            Me._FileNumber = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("FileNumber")
        End Set
    End Property
    Private _FileNumber As String

    '''<summary>
    '''There are no comments for Property Exempt in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property Exempt() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Exempt
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("Exempt")
            ' A nullable Boolean has three states. Nothing is distinct from False, and code that
            ' tests it must decide what Nothing means.
            Me._Exempt = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Exempt")
        End Set
    End Property
    Private _Exempt As Global.System.Nullable(Of Boolean)

    '''<summary>
    '''There are no comments for Property Charged in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property Charged() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Charged
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("Charged")
            ' Three states like Exempt: True, False or Nothing.
            Me._Charged = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Charged")
        End Set
    End Property
    Private _Charged As Global.System.Nullable(Of Boolean)

    '''<summary>
    '''There are no comments for Property TitleNumber in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property TitleNumber() As String
        Get
            Return Me._TitleNumber
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("TitleNumber")
            Me._TitleNumber = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("TitleNumber")
        End Set
    End Property
    Private _TitleNumber As String

    '''<summary>
    '''There are no comments for Property CreateDateTime in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property CreateDateTime() As Global.System.Nullable(Of Date)
        Get
            Return Me._CreateDateTime
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("CreateDateTime")
            Me._CreateDateTime = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CreateDateTime")
        End Set
    End Property
    Private _CreateDateTime As Global.System.Nullable(Of Date)

    '''<summary>
    '''There are no comments for Property CreatorID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property CreatorID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._CreatorID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("CreatorID")
            Me._CreatorID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CreatorID")
        End Set
    End Property
    Private _CreatorID As Global.System.Nullable(Of Integer)

    '''<summary>
    '''There are no comments for Property LastModDateTime in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property LastModDateTime() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastModDateTime
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("LastModDateTime")
            Me._LastModDateTime = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastModDateTime")
        End Set
    End Property
    Private _LastModDateTime As Global.System.Nullable(Of Date)

    '''<summary>
    '''There are no comments for Property LastModID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property LastModID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._LastModID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("LastModID")
            Me._LastModID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastModID")
        End Set
    End Property
    Private _LastModID As Global.System.Nullable(Of Integer)

    '''<summary>
    '''There are no comments for Property ValidatedDate in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ValidatedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._ValidatedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("ValidatedDate")
            Me._ValidatedDate = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ValidatedDate")
        End Set
    End Property
    Private _ValidatedDate As Global.System.Nullable(Of Date)

    '''<summary>
    '''There are no comments for Property PrintReturnLabel in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property PrintReturnLabel() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._PrintReturnLabel
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("PrintReturnLabel")
            ' Nothing here is neither True nor False; callers that print labels must treat it one
            ' way or the other.
            Me._PrintReturnLabel = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("PrintReturnLabel")
        End Set
    End Property
    Private _PrintReturnLabel As Global.System.Nullable(Of Boolean)

    '''<summary>
    '''There are no comments for Property eRecorded in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property eRecorded() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._eRecorded
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("eRecorded")
            ' Nothing is distinct from False for this flag as well.
            Me._eRecorded = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("eRecorded")
        End Set
    End Property
    Private _eRecorded As Global.System.Nullable(Of Boolean)

    '''<summary>
    '''There are no comments for Property eVendorID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property eVendorID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._eVendorID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("eVendorID")
            ' Nullable on Document, while ePackage.eVendorID is required. A document can therefore
            ' have no vendor id even when it was received in a package.
            Me._eVendorID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("eVendorID")
        End Set
    End Property
    Private _eVendorID As Global.System.Nullable(Of Integer)

    '''<summary>
    '''There are no comments for Property DocNumberPadded in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property DocNumberPadded() As String
        Get
            Return Me._DocNumberPadded
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("DocNumberPadded")
            ' A separate stored column. Setting DocNumber does not update it, so the two can
            ' differ unless both are assigned.
            Me._DocNumberPadded = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("DocNumberPadded")
        End Set
    End Property
    Private _DocNumberPadded As String

    '''<summary>
    '''There are no comments for Property ExpirationDate in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ExpirationDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._ExpirationDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("ExpirationDate")
            Me._ExpirationDate = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ExpirationDate")
        End Set
    End Property
    Private _ExpirationDate As Global.System.Nullable(Of Date)

    '''<summary>
    '''There are no comments for Property MortgageAmount in the schema.
    '''</summary>
    <DataMemberAttribute(), EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property MortgageAmount() As Global.System.Nullable(Of Decimal)
        Get
            Return Me._MortgageAmount
        End Get
        Set(ByVal value As Global.System.Nullable(Of Decimal))
            Me.ReportPropertyChanging("MortgageAmount")
            ' Same nullable Decimal handling as Paid. The attributes above sit on one line, which
            ' has the same effect as the split form used elsewhere.
            Me._MortgageAmount = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("MortgageAmount")
        End Set
    End Property
    Private _MortgageAmount As Global.System.Nullable(Of Decimal)

    '''<summary>
    '''There are no comments for Property AffectsCash in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    Public Property AffectsCash() As Boolean
        Get
            Return Me._AffectsCash
        End Get
        Set(ByVal value As Boolean)
            Me.ReportPropertyChanging("AffectsCash")
            ' The column allows no null, so there is no third state here, unlike the nullable
            ' flags above.
            Me._AffectsCash = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("AffectsCash")
        End Set
    End Property
    Private _AffectsCash As Boolean

End Class

''' <summary>
''' One electronic package submitted by a vendor, mapped to the ePackage entity. It is serialized by
''' reference like Document, so a package shared across a graph stays one object.
''' </summary>
<System.Serializable(),  _
 System.Runtime.Serialization.DataContractAttribute(IsReference:=true),  _
 System.Data.Objects.DataClasses.EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="ePackage")>  _
Public Class ePackage
    Inherits System.Data.Objects.DataClasses.EntityObject
    
    '''<summary>
    ''' Create a new ePackage object.
    '''</summary>
    '''<param name="ePackageID">Initial value of the ePackageID property.</param>
    '''<param name="eVendorID">Initial value of the eVendorID property.</param>
    '''<param name="statusID">Initial value of the StatusID property.</param>
    '''<param name="packageNumber">Initial value of the PackageNumber property.</param>
    Public Shared Function CreateePackage(ByVal ePackageID As Integer, ByVal eVendorID As Integer, ByVal statusID As Integer, ByVal packageNumber As String) As ePackage
        ' All four required columns are set through their setters. A Nothing packageNumber
        ' therefore throws at the PackageNumber assignment, before the object is returned.
        Dim newPackage As ePackage = New ePackage()
        newPackage.ePackageID = ePackageID
        newPackage.eVendorID = eVendorID
        newPackage.StatusID = statusID
        newPackage.PackageNumber = packageNumber
        Return newPackage
    End Function

    '''<summary>
    '''There are no comments for Property ePackageID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false)>  _
    Public Property ePackageID() As Integer
        Get
            Return Me._ePackageID
        End Get
        Set(ByVal value As Integer)
            ' A tracked entity's key cannot change once attached, and the change report throws.
            ' This guard lets callers reassign an equal package key without raising that error.
            If (Me._ePackageID <> value) Then
                Me.ReportPropertyChanging("ePackageID")
                Me._ePackageID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ePackageID")
            End If
        End Set
    End Property
    Private _ePackageID As Integer

    '''<summary>
    '''There are no comments for Property eVendorID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    Public Property eVendorID() As Integer
        Get
            Return Me._eVendorID
        End Get
        Set(ByVal value As Integer)
            Me.ReportPropertyChanging("eVendorID")
            ' Required on a package, unlike the nullable vendor id on Document. An unassigned
            ' value is stored as 0.
            Me._eVendorID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("eVendorID")
        End Set
    End Property
    Private _eVendorID As Integer

    '''<summary>
    '''There are no comments for Property StatusID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    Public Property StatusID() As Integer
        Get
            Return Me._StatusID
        End Get
        Set(ByVal value As Integer)
            Me.ReportPropertyChanging("StatusID")
            ' Required integer; 0 when never assigned.
            Me._StatusID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("StatusID")
        End Set
    End Property
    Private _StatusID As Integer

    '''<summary>
    '''There are no comments for Property PackageNumber in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    Public Property PackageNumber() As String
        Get
            Return Me._PackageNumber
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("PackageNumber")
            ' The false flag makes SetValidValue reject Nothing with a constraint exception,
            ' matching IsNullable:=false on this column. An empty string is accepted.
            Me._PackageNumber = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, false)
            Me.ReportPropertyChanged("PackageNumber")
        End Set
    End Property
    Private _PackageNumber As String

    '''<summary>
    '''There are no comments for Property SubmitterName in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property SubmitterName() As String
        Get
            Return Me._SubmitterName
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("SubmitterName")
            Me._SubmitterName = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("SubmitterName")
        End Set
    End Property
    Private _SubmitterName As String

    '''<summary>
    '''There are no comments for Property DateTimeReceived in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property DateTimeReceived() As Global.System.Nullable(Of Date)
        Get
            Return Me._DateTimeReceived
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("DateTimeReceived")
            Me._DateTimeReceived = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateTimeReceived")
        End Set
    End Property
    Private _DateTimeReceived As Global.System.Nullable(Of Date)

    '''<summary>
    '''There are no comments for Property XMLRelativePath in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property XMLRelativePath() As String
        Get
            Return Me._XMLRelativePath
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("XMLRelativePath")
            ' The relative path and the file name are separate columns. This class does not
            ' combine them into a full path.
            Me._XMLRelativePath = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("XMLRelativePath")
        End Set
    End Property
    Private _XMLRelativePath As String

    '''<summary>
    '''There are no comments for Property XMLFileName in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property XMLFileName() As String
        Get
            Return Me._XMLFileName
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("XMLFileName")
            Me._XMLFileName = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("XMLFileName")
        End Set
    End Property
    Private _XMLFileName As String

    '''<summary>
    '''There are no comments for Property WorkflowTaskID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property WorkflowTaskID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._WorkflowTaskID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("WorkflowTaskID")
            Me._WorkflowTaskID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("WorkflowTaskID")
        End Set
    End Property
    Private _WorkflowTaskID As Global.System.Nullable(Of Integer)

    '''<summary>
    '''There are no comments for Property ContactName in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ContactName() As String
        Get
            Return Me._ContactName
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ContactName")
            Me._ContactName = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ContactName")
        End Set
    End Property
    Private _ContactName As String

    '''<summary>
    '''There are no comments for Property ContactType in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ContactType() As String
        Get
            Return Me._ContactType
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ContactType")
            Me._ContactType = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ContactType")
        End Set
    End Property
    Private _ContactType As String

    '''<summary>
    '''There are no comments for Property ContactValue in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property ContactValue() As String
        Get
            Return Me._ContactValue
        End Get
        Set(ByVal value As String)
            Me.ReportPropertyChanging("ContactValue")
            Me._ContactValue = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true)
            Me.ReportPropertyChanged("ContactValue")
        End Set
    End Property
    Private _ContactValue As String

    '''<summary>
    '''There are no comments for Property DocumentCount in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=true)>  _
    Public Property DocumentCount() As Global.System.Nullable(Of Integer)
        Get
            Return Me._DocumentCount
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("DocumentCount")
            ' A stored count, not computed from the ePackageDocument rows. Adding or removing link
            ' rows does not change it here.
            Me._DocumentCount = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DocumentCount")
        End Set
    End Property
    Private _DocumentCount As Global.System.Nullable(Of Integer)

End Class

''' <summary>
''' Link row placing one Document in one ePackage at a given position. It holds only the scalar ids;
''' the related objects are not loaded or resolved through this class.
''' </summary>
<System.Serializable(),  _
 System.Runtime.Serialization.DataContractAttribute(IsReference:=true),  _
 System.Data.Objects.DataClasses.EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="ePackageDocument")>  _
Public Class ePackageDocument
    Inherits System.Data.Objects.DataClasses.EntityObject
    
    '''<summary>
    ''' Create a new ePackageDocument object.
    '''</summary>
    '''<param name="ePackageDocumentID">Initial value of the ePackageDocumentID property.</param>
    '''<param name="ePackageID">Initial value of the ePackageID property.</param>
    '''<param name="docID">Initial value of the DocID property.</param>
    '''<param name="documentSequence">Initial value of the DocumentSequence property.</param>
    Public Shared Function CreateePackageDocument(ByVal ePackageDocumentID As Integer, ByVal ePackageID As Integer, ByVal docID As Integer, ByVal documentSequence As Integer) As ePackageDocument
        ' All four columns are required integers. Any that a caller leaves at 0 would be stored as
        ' 0, not as missing.
        Dim newPackageDocument As ePackageDocument = New ePackageDocument()
        newPackageDocument.ePackageDocumentID = ePackageDocumentID
        newPackageDocument.ePackageID = ePackageID
        newPackageDocument.DocID = docID
        newPackageDocument.DocumentSequence = documentSequence
        Return newPackageDocument
    End Function

    '''<summary>
    '''There are no comments for Property ePackageDocumentID in the schema.
    '''</summary>
	<EdmScalarPropertyAttribute(EntityKeyProperty:=true, IsNullable:=false),  _
	DataMemberAttribute()>  _
    Public Property ePackageDocumentID() As Integer
        Get
            Return Me._ePackageDocumentID
        End Get
        Set(ByVal value As Integer)
            ' The equality guard keeps reassigning the same key value from reaching the change
            ' report, which throws for a key on an attached entity.
            If (Me._ePackageDocumentID <> value) Then
                Me.ReportPropertyChanging("ePackageDocumentID")
                Me._ePackageDocumentID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ePackageDocumentID")
            End If
        End Set
    End Property
    Private _ePackageDocumentID As Integer

    '''<summary>
    '''There are no comments for Property ePackageID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    Public Property ePackageID() As Integer
        Get
            Return Me._ePackageID
        End Get
        Set(ByVal value As Integer)
            Me.ReportPropertyChanging("ePackageID")
            ' A plain integer, not a reference. This class does not check that a package with this
            ' id exists.
            Me._ePackageID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ePackageID")
        End Set
    End Property
    Private _ePackageID As Integer

    '''<summary>
    '''There are no comments for Property DocID in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    Public Property DocID() As Integer
        Get
            Return Me._DocID
        End Get
        Set(ByVal value As Integer)
            Me.ReportPropertyChanging("DocID")
            ' Like ePackageID, this is an id only; the setter does not check that a Document with
            ' this DocID exists.
            Me._DocID = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DocID")
        End Set
    End Property
    Private _DocID As Integer

    '''<summary>
    '''There are no comments for Property DocumentSequence in the schema.
    '''</summary>
	<DataMemberAttribute(),  _
	EdmScalarPropertyAttribute(EntityKeyProperty:=false, IsNullable:=false)>  _
    Public Property DocumentSequence() As Integer
        Get
            Return Me._DocumentSequence
        End Get
        Set(ByVal value As Integer)
            Me.ReportPropertyChanging("DocumentSequence")
            ' The position of the document within its package. Nothing in this class checks that
            ' positions are unique or gap-free within a package. Readers that need the order must
            ' sort by this value, since row or key order is not the sequence.
            Me._DocumentSequence = Global.System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DocumentSequence")
        End Set
    End Property
    Private _DocumentSequence As Integer

End Class
