' Maps ERecordingDocTempFieldTypeEntity onto the TemporaryERecordingDocumentFieldTypes table, with
' a key the application supplies and a short required non-Unicode field name.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class ERecordingDocTempFieldTypeEntityMap
        Inherits EntityTypeConfiguration(Of ERecordingDocTempFieldTypeEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()
            ' Key
            HasKey(Function(t) t.ERecordingDocTempFieldID)
            ' With generation turned off, the caller must set the ID before inserting, and the
            ' database will not create one.
            Me.Property(Function(t) t.ERecordingDocTempFieldID).HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.None)

            ' Properties
            Me.Property(Function(t) t.FieldName).HasMaxLength(30).IsUnicode(False)

            ' Table & Column Mappings
            ToTable("TemporaryERecordingDocumentFieldTypes")
            Me.Property(Function(t) t.ERecordingDocTempFieldID).HasColumnName("ERecordingDocTempFieldID").IsRequired()
            ' The FieldName limit of 30 characters set above still applies alongside IsRequired.
            Me.Property(Function(t) t.FieldName).HasColumnName("FieldName").IsRequired()
        End Sub
    End Class
End Namespace
