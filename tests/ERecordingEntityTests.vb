Imports System.Data
Imports ERecordingModule
Imports Xunit

Public Class ERecordingEntityTests

    <Fact>
    Public Sub FactorySetsValuesAndSettersReportOnlyRealKeyChanges()
        Dim field = TemporaryERecordingDocumentField.CreateTemporaryERecordingDocumentField(3, 12, 1, "note")
        Assert.Equal({3, 12, 1}, {field.TemporaryERecordingFieldID, field.ePackageId, field.SequenceNumber})
        Assert.Equal("note", field.FieldValue)

        Dim reported As New List(Of String)
        AddHandler field.PropertyChanged, Sub(sender, e) reported.Add(e.PropertyName)
        field.TemporaryERecordingFieldID = 3
        field.ePackageId = 12
        field.TemporaryERecordingFieldID = 4
        Assert.Equal({"ePackageId", "TemporaryERecordingFieldID"}, reported)

        Assert.Throws(Of PropertyConstraintException)(Sub() TemporaryERecordingDocumentField.CreateTemporaryERecordingDocumentField(1, 1, 1, Nothing))
    End Sub

    <Fact>
    Public Sub AFieldGivenATypeAppearsAmongThatTypesFields()
        Dim fieldType = TemporaryERecordingDocumentFieldType.CreateTemporaryERecordingDocumentFieldType(1, "InternalNotes")
        Dim field = TemporaryERecordingDocumentField.CreateTemporaryERecordingDocumentField(0, 12, 1, "note")

        field.TemporaryERecordingDocumentFieldType = fieldType

        Assert.Same(field, fieldType.TemporaryERecordingDocumentFields.Single())
    End Sub

End Class
