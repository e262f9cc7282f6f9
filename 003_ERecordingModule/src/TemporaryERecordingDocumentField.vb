' Maps one temporary e-recording document field row to an Entity Framework object. It holds an
' integer key, a package id, a sequence number and a required text value, plus a many-to-one link
' to its field type. Each scalar setter runs the same order: partial Changing hook, tracker
' notice, validation, assignment, changed notice, then the partial Changed hook. Change tracking
' and PropertyChanged listeners therefore see every write. Both navigation properties read and
' write one EntityReference obtained from the relationship manager, so the object view and the
' reference view share a single association.
Imports System
Imports System.ComponentModel
Imports System.Data.Objects.DataClasses
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

<EdmEntityTypeAttribute(NamespaceName:="eRecordingModel", Name:="TemporaryERecordingDocumentField"),
 Serializable(),
 DataContractAttribute(IsReference:=True)>
Partial Public Class TemporaryERecordingDocumentField
    Inherits EntityObject

#Region "Factory Method"

    ''' <summary>
    ''' Create a new TemporaryERecordingDocumentField object.
    ''' </summary>
    ''' <param name="temporaryERecordingFieldID">Initial value of the TemporaryERecordingFieldID property.</param>
    ''' <param name="ePackageId">Initial value of the ePackageId property.</param>
    ''' <param name="sequenceNumber">Initial value of the SequenceNumber property.</param>
    ''' <param name="fieldValue">Initial value of the FieldValue property.</param>
    Public Shared Function CreateTemporaryERecordingDocumentField(temporaryERecordingFieldID As Global.System.Int32, ePackageId As Global.System.Int32, sequenceNumber As Global.System.Int32, fieldValue As Global.System.String) As TemporaryERecordingDocumentField
        ' Values go through the public setters, so each is validated and reported like any later
        ' change. A Nothing fieldValue makes the FieldValue setter throw before any object is
        ' returned. The field type link is not set here and stays empty until assigned.
        Dim documentField As New TemporaryERecordingDocumentField()
        documentField.TemporaryERecordingFieldID = temporaryERecordingFieldID
        documentField.ePackageId = ePackageId
        documentField.SequenceNumber = sequenceNumber
        documentField.FieldValue = fieldValue
        Return documentField
    End Function

#End Region

#Region "Primitive Properties"

    ''' <summary>
    ''' There are no comments for Property TemporaryERecordingFieldID in the schema.
    ''' </summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False),
     DataMemberAttribute()>
    Public Property TemporaryERecordingFieldID() As Global.System.Int32
        Get
            Return _TemporaryERecordingFieldID
        End Get
        Set(value As Global.System.Int32)
            ' Only the key setter compares first. Assigning 5 when the key is already 5 skips the
            ' hooks and notices entirely, while assigning 7 runs them all. The change tracker
            ' rejects a changed key on an attached entity, so this guard keeps same-value writes
            ' harmless.
            If (Not _TemporaryERecordingFieldID = value) Then
                OnTemporaryERecordingFieldIDChanging(value)
                ' This must precede the field write so the tracker can capture the original value,
                ' and ReportPropertyChanged afterward must name the same property.
                ReportPropertyChanging("TemporaryERecordingFieldID")
                _TemporaryERecordingFieldID = StructuralObject.SetValidValue(value, "TemporaryERecordingFieldID")
                ReportPropertyChanged("TemporaryERecordingFieldID")
                OnTemporaryERecordingFieldIDChanged()
            End If
        End Set
    End Property
    Private _TemporaryERecordingFieldID As Global.System.Int32
    Partial Private Sub OnTemporaryERecordingFieldIDChanging(value As Global.System.Int32)
    End Sub
    Partial Private Sub OnTemporaryERecordingFieldIDChanged()
    End Sub

    ''' <summary>
    ''' There are no comments for Property ePackageId in the schema.
    ''' </summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False),
     DataMemberAttribute()>
    Public Property ePackageId() As Global.System.Int32
        Get
            Return _ePackageId
        End Get
        Set(value As Global.System.Int32)
            ' Unlike the key, there is no equality check here, so reassigning the same package id
            ' still raises both hooks and both notices.
            OnePackageIdChanging(value)
            ReportPropertyChanging("ePackageId")
            _ePackageId = StructuralObject.SetValidValue(value, "ePackageId")
            ReportPropertyChanged("ePackageId")
            OnePackageIdChanged()
        End Set
    End Property
    Private _ePackageId As Global.System.Int32
    Partial Private Sub OnePackageIdChanging(value As Global.System.Int32)
    End Sub
    Partial Private Sub OnePackageIdChanged()
    End Sub

    ''' <summary>
    ''' There are no comments for Property SequenceNumber in the schema.
    ''' </summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False),
     DataMemberAttribute()>
    Public Property SequenceNumber() As Global.System.Int32
        Get
            Return _SequenceNumber
        End Get
        Set(value As Global.System.Int32)
            OnSequenceNumberChanging(value)
            ReportPropertyChanging("SequenceNumber")
            _SequenceNumber = StructuralObject.SetValidValue(value, "SequenceNumber")
            ReportPropertyChanged("SequenceNumber")
            OnSequenceNumberChanged()
        End Set
    End Property
    Private _SequenceNumber As Global.System.Int32
    Partial Private Sub OnSequenceNumberChanging(value As Global.System.Int32)
    End Sub
    Partial Private Sub OnSequenceNumberChanged()
    End Sub

    ''' <summary>
    ''' There are no comments for Property FieldValue in the schema.
    ''' </summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False),
     DataMemberAttribute()>
    Public Property FieldValue() As Global.System.String
        Get
            Return _FieldValue
        End Get
        Set(value As Global.System.String)
            OnFieldValueChanging(value)
            ReportPropertyChanging("FieldValue")
            ' False marks the value as not nullable, so Nothing throws a constraint exception.
            ' That happens after ReportPropertyChanging has already run, and the field keeps its
            ' prior value.
            _FieldValue = StructuralObject.SetValidValue(value, False, "FieldValue")
            ReportPropertyChanged("FieldValue")
            OnFieldValueChanged()
        End Set
    End Property
    Private _FieldValue As Global.System.String
    Partial Private Sub OnFieldValueChanging(value As Global.System.String)
    End Sub
    Partial Private Sub OnFieldValueChanged()
    End Sub

#End Region

#Region "Navigation Properties"

    ''' <summary>
    ''' There are no comments for TemporaryERecordingDocumentFieldType in the schema.
    ''' </summary>
    <XmlIgnoreAttribute(),
     SoapIgnoreAttribute(),
     DataMemberAttribute(),
     EdmRelationshipNavigationPropertyAttribute("eRecordingModel",
                "FK_dbo_TemporaryERecordingDocumentFields_dbo_TemporaryERecordingDocumentFieldTypes_ERecordingDocTempFieldID",
                "TemporaryERecordingDocumentFieldType")>
    Public Property TemporaryERecordingDocumentFieldType() As TemporaryERecordingDocumentFieldType
        Get
            ' Returns Nothing when no field type is related or the reference has not been loaded.
            ' The association name must equal the attribute's name prefixed with the
            ' eRecordingModel namespace, or the lookup fails at run time.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.
                GetRelatedReference(Of TemporaryERecordingDocumentFieldType)("eRecordingModel.FK_dbo_TemporaryERecordingDocumentFields_dbo_TemporaryERecordingDocumentFieldTypes_ERecordingDocTempFieldID",
                                "TemporaryERecordingDocumentFieldType").Value
        End Get
        Set(value As TemporaryERecordingDocumentFieldType)
            ' Assigning Nothing removes the link. Assigning a type also fixes up that type's
            ' TemporaryERecordingDocumentFields collection, because both ends share one
            ' association.
            CType(Me, IEntityWithRelationships).RelationshipManager.
                GetRelatedReference(Of TemporaryERecordingDocumentFieldType)("eRecordingModel.FK_dbo_TemporaryERecordingDocumentFields_dbo_TemporaryERecordingDocumentFieldTypes_ERecordingDocTempFieldID",
                                "TemporaryERecordingDocumentFieldType").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the EntityReference itself so callers can Load it or read its EntityKey. It is
    ''' hidden from designers but kept as a data member, so the link survives DataContract
    ''' serialization.
    ''' </summary>
    <BrowsableAttribute(False),
     DataMemberAttribute()>
    Public Property TemporaryERecordingDocumentFieldTypeReference() As EntityReference(Of TemporaryERecordingDocumentFieldType)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.
                GetRelatedReference(Of TemporaryERecordingDocumentFieldType)("eRecordingModel.FK_dbo_TemporaryERecordingDocumentFields_dbo_TemporaryERecordingDocumentFieldTypes_ERecordingDocTempFieldID",
                                "TemporaryERecordingDocumentFieldType")
        End Get
        Set(value As EntityReference(Of TemporaryERecordingDocumentFieldType))
            ' A Nothing value is ignored rather than clearing the link. A non-null reference, such
            ' as one produced by deserialization, is attached to this entity's relationship
            ' manager.
            If (Not value Is Nothing) Then
                CType(Me, IEntityWithRelationships).RelationshipManager.
                    InitializeRelatedReference(Of TemporaryERecordingDocumentFieldType)("eRecordingModel.FK_dbo_TemporaryERecordingDocumentFields_dbo_TemporaryERecordingDocumentFieldTypes_ERecordingDocTempFieldID",
                                                    "TemporaryERecordingDocumentFieldType",
                                                    value)
            End If
        End Set
    End Property

#End Region

End Class
