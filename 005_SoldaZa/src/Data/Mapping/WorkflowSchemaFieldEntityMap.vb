' Maps the schema-field link entity to WorkflowSchemaFields, pairing a schema with a field and
' three flag columns. Entity Framework uses these settings to build its model and generate SQL.
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace Data.Mapping
    Public Class WorkflowSchemaFieldEntityMap
        Inherits EntityTypeConfiguration(Of WorkflowSchemaFieldEntity)
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMapping)>
        Public Sub New()
            ToTable("WorkflowSchemaFields")
            HasKey(Function(x) x.SchemaFieldId)

            ' The database assigns this identity key on insert, not the caller.
            Me.Property(Function(x) x.SchemaFieldId).HasColumnName("SchemaFieldID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.SchemaId).HasColumnName("SchemaID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.FieldId).HasColumnName("FieldID").IsOptional().HasColumnType("int")
            ' Required, ReKey and Warning are nullable bits, so each can hold NULL as well as true
            ' or false, and any code reading them must handle NULL.
            Me.Property(Function(x) x.Required).HasColumnName("Required").IsOptional().HasColumnType("bit")
            Me.Property(Function(x) x.ReKey).HasColumnName("ReKey").IsOptional().HasColumnType("bit")
            Me.Property(Function(x) x.Warning).HasColumnName("Warning").IsOptional().HasColumnType("bit")
        End Sub
    End Class
End Namespace
