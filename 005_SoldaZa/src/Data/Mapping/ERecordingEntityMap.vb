' Maps the electronic recording entity onto the eRecording table. It sets a database-generated
' integer key and two optional references to a document, one by numeric ID and one by GUID text.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Namespace Data.Mapping
  Public Class ERecordingEntityMap
    Inherits EntityTypeConfiguration(Of ERecordingEntity)

#Region " Constructor "
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFrameworkMapping)>
    Public Sub New()
      'Primary key
      ToTable("eRecording")
      HasKey(Function(x) x.ERecordingId)

      'Properties
      Me.Property(Function(x) x.ERecordingId).HasColumnName("eRecordingID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
      Me.Property(Function(x) x.DocumentID).HasColumnName("DocID").IsOptional().HasColumnType("int")
      ' The fixed char(36) column fits a GUID in its hyphenated text form: 32 hex digits plus 4
      ' hyphens.
      Me.Property(Function(x) x.DocumentGUID).HasColumnName("DocGUID").IsOptional().IsFixedLength().IsUnicode(False).HasColumnType("char").HasMaxLength(36)

    End Sub

#End Region

  End Class
End Namespace
