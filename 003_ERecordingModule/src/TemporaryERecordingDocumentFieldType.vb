' Maps a temporary e-recording document field type to an Entity Framework object holding an
' integer key and a required name. It also exposes the fields that use this type as a collection.
' This is the collection side of the same association whose reference side is
' TemporaryERecordingDocumentField. Adding a field here, or setting that field's type, therefore
' updates both ends. Scalar setters follow the Changing hook, tracker notice, validation, changed
' notice and Changed hook order, so tracking and PropertyChanged listeners see each assignment.
Imports System
Imports System.Data.Objects.DataClasses
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="TemporaryERecordingDocumentFieldType"),
 Serializable(),
 DataContractAttribute(IsReference:=True)>
Partial Public Class TemporaryERecordingDocumentFieldType
    Inherits EntityObject

#Region "Factory Method"

    ''' <summary>
    ''' Create a new TemporaryERecordingDocumentFieldType object.
    ''' </summary>
    ''' <param name="eRecordingDocTempFieldID">Initial value of the ERecordingDocTempFieldID property.</param>
    ''' <param name="fieldName">Initial value of the FieldName property.</param>
    Public Shared Function CreateTemporaryERecordingDocumentFieldType(eRecordingDocTempFieldID As Global.System.Int32, fieldName As Global.System.String) As TemporaryERecordingDocumentFieldType
        ' Values are set through the setters, so a Nothing fieldName throws from the FieldName
        ' setter. The fields collection starts empty.
        Dim fieldType As New TemporaryERecordingDocumentFieldType()
        fieldType.ERecordingDocTempFieldID = eRecordingDocTempFieldID
        fieldType.FieldName = fieldName
        Return fieldType
    End Function

#End Region

#Region "Primitive Properties"

    ''' <summary>
    ''' There are no comments for Property ERecordingDocTempFieldID in the schema.
    ''' </summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False),
     DataMemberAttribute()>
    Public Property ERecordingDocTempFieldID() As Global.System.Int32
        Get
            Return _ERecordingDocTempFieldID
        End Get
        Set(value As Global.System.Int32)
            ' Same-value writes to the key are skipped: setting 3 over 3 raises nothing. This
            ' stops repeated assignment from tripping the change tracker's rule against changing
            ' an attached entity's key.
            If (Not _ERecordingDocTempFieldID = value) Then
                OnERecordingDocTempFieldIDChanging(value)
                ReportPropertyChanging("ERecordingDocTempFieldID")
                _ERecordingDocTempFieldID = StructuralObject.SetValidValue(value, "ERecordingDocTempFieldID")
                ReportPropertyChanged("ERecordingDocTempFieldID")
                OnERecordingDocTempFieldIDChanged()
            End If
        End Set
    End Property
    Private _ERecordingDocTempFieldID As Global.System.Int32
    Partial Private Sub OnERecordingDocTempFieldIDChanging(value As Global.System.Int32)
    End Sub
    Partial Private Sub OnERecordingDocTempFieldIDChanged()
    End Sub

    ''' <summary>
    ''' There are no comments for Property FieldName in the schema.
    ''' </summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False),
     DataMemberAttribute()>
    Public Property FieldName() As Global.System.String
        Get
            Return _FieldName
        End Get
        Set(value As Global.System.String)
            OnFieldNameChanging(value)
            ReportPropertyChanging("FieldName")
            ' False forbids Nothing, which throws after ReportPropertyChanging has already
            ' announced the change. FieldName has no equality check, so reassigning the same name
            ' still raises every notice.
            _FieldName = StructuralObject.SetValidValue(value, False, "FieldName")
            ReportPropertyChanged("FieldName")
            OnFieldNameChanged()
        End Set
    End Property
    Private _FieldName As Global.System.String
    Partial Private Sub OnFieldNameChanging(value As Global.System.String)
    End Sub
    Partial Private Sub OnFieldNameChanged()
    End Sub

#End Region

#Region "Navigation Properties"

    ''' <summary>
    ''' There are no comments for TemporaryERecordingDocumentFields in the schema.
    ''' </summary>
    <XmlIgnoreAttribute(),
     SoapIgnoreAttribute(),
     DataMemberAttribute(),
     EdmRelationshipNavigationPropertyAttribute("eRecordingModel",
                "FK_dbo_TemporaryERecordingDocumentFields_dbo_TemporaryERecordingDocumentFieldTypes_ERecordingDocTempFieldID",
                "TemporaryERecordingDocumentField")>
    Public Property TemporaryERecordingDocumentFields() As EntityCollection(Of TemporaryERecordingDocumentField)
        Get
            ' The collection comes from the relationship manager under the shared association
            ' name. Adding or removing a field here sets or clears that field's
            ' TemporaryERecordingDocumentFieldType.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.
                GetRelatedCollection(Of TemporaryERecordingDocumentField)("eRecordingModel.FK_dbo_TemporaryERecordingDocumentFields_dbo_TemporaryERecordingDocumentFieldTypes_ERecordingDocTempFieldID",
                                "TemporaryERecordingDocumentField")
        End Get
        Set(value As EntityCollection(Of TemporaryERecordingDocumentField))
            ' Nothing is ignored. A deserialized collection is handed to
            ' InitializeRelatedCollection so it becomes this entity's end of the association.
            If (Not value Is Nothing) Then
                CType(Me, IEntityWithRelationships).RelationshipManager.
                    InitializeRelatedCollection(Of TemporaryERecordingDocumentField)("eRecordingModel.FK_dbo_TemporaryERecordingDocumentFields_dbo_TemporaryERecordingDocumentFieldTypes_ERecordingDocTempFieldID",
                                                     "TemporaryERecordingDocumentField",
                                                     value)
            End If
        End Set
    End Property

#End Region

End Class
