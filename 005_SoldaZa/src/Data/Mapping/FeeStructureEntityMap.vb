' Maps fee structure entities to the FeeStructures table, with FeeStructureID as the key and a
' 50-character limit on Name. It also links each structure to its FeeItems through their
' FeeStructureId foreign key. That link is optional, so a fee item may exist without a structure.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class FeeStructureEntityMap
        Inherits EntityTypeConfiguration(Of FeeStructureEntity)

        <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.FeeStructureID)

            ' Properties
            Me.Property(Function(t) t.Name).HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("FeeStructures")
            ' Active and RequirePagesInput get only a column name here, with no length or required
            ' rule.
            Me.Property(Function(t) t.FeeStructureID).HasColumnName("FeeStructureID")
            Me.Property(Function(t) t.Name).HasColumnName("Name")
            Me.Property(Function(t) t.Active).HasColumnName("Active")
            Me.Property(Function(t) t.RequirePagesInput).HasColumnName("RequirePagesInput")

            ' Relationships
            Me.HasMany(Function(model) model.FeeItems).WithOptional().HasForeignKey(Function(reverse) reverse.FeeStructureId)
        End Sub
    End Class

End Namespace
