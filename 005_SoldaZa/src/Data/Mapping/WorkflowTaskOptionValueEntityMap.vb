' Maps option values to WorkflowTaskOptionValues, where each row holds one string value for a
' given task and option.
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace Data.Mapping
    Public Class WorkflowTaskOptionValueEntityMap
        Inherits EntityTypeConfiguration(Of WorkflowTaskOptionValueEntity)
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMapping)>
        Public Sub New()
            ToTable("WorkflowTaskOptionValues")
            HasKey(Function(x) x.ID)

            ' No column type is given, so the SQL type follows the CLR type of ID, while the
            ' database still generates the value.
            Me.Property(Function(x) x.ID).HasColumnName("ID").IsRequired().HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.WorkflowTaskOptionId).HasColumnName("WorkflowTaskOptionId").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.WorkflowTaskId).HasColumnName("WorkflowTaskID").IsRequired().HasColumnType("int")
            ' Values are stored as strings whatever the option, so a 51-character value does not
            ' fit this column.
            Me.Property(Function(x) x.OptionValue).HasColumnName("OptionValue").IsRequired().IsUnicode(False).IsRequired().HasMaxLength(50)
        End Sub
    End Class
End Namespace
