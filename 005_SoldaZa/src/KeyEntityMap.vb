Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.Data.Entity.ModelConfiguration

Public Class KeyEntityMap
    Inherits EntityTypeConfiguration(Of KeyEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
    Public Sub New()
        Me.ToTable("Keys")
        Me.HasKey(Function(x) x.KeyId)

        ' KeyID is a string key supplied by the caller. None means EF inserts the given value, so
        ' it must be set before saving, and two entities with the same KeyID cannot be tracked in
        ' one context.
        Me.Property(Function(x) x.KeyId).HasColumnName("KeyID").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50).HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
        Me.Property(Function(x) x.KeyGroupId).HasColumnName("KeyGroupID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.KeyName).HasColumnName("KeyName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(4096)
        ' Warning is an optional bit, so it can be null in the table.
        Me.Property(Function(x) x.Warning).HasColumnName("Warning").IsOptional().HasColumnType("bit")

    End Sub
End Class
