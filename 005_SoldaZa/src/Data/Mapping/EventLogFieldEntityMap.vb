' Maps event log field definitions onto the EventLogFields table. Each definition is an identity
' key plus an optional short name and an optional template text, both stored as non-Unicode
' varchar.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Namespace Data.Mapping
  Public Class EventLogFieldEntityMap
    Inherits EntityTypeConfiguration(Of EventLogFieldEntity)

#Region " Constructor "
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFrameworkMapping)>
    Public Sub New()
      'Primary key
      ToTable("EventLogFields")
      HasKey(Function(x) x.FieldId)

      'Properties
      Me.Property(Function(x) x.FieldId).HasColumnName("FieldID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
      ' Both text columns are optional. Name is capped at 30 characters and Template at 128, and a
      ' longer value fails validation on save.
      Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
      Me.Property(Function(x) x.Template).HasColumnName("Template").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(128)

    End Sub

#End Region

  End Class

End Namespace
