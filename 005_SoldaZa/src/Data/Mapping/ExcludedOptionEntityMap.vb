' Maps ExcludedOptionEntity onto the ExcludedOptionKeys table: an identity integer key plus a
' required varchar(50) option key.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping
    Public Class ExcludedOptionEntityMap
        Inherits EntityTypeConfiguration(Of ExcludedOptionEntity)

        ''' <summary>
        ''' This attribute comes from the project's own attributes namespace and takes a reason
        ''' value, unlike the System.Diagnostics form used in other maps.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UseDatabaseContext)>
        Sub New()

            ' Table & Column Mappings
            ToTable("ExcludedOptionKeys")
            HasKey(Function(x) x.ExcludedOptionId)
            Me.Property(Function(x) x.ExcludedOptionId).HasColumnName("ExcludedOptionId").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            ' The key text is required, non-Unicode and limited to 50 characters.
            Me.Property(Function(x) x.ExcludedOptionKey).HasColumnName("ExcludedOptionKey").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)

        End Sub

    End Class
End Namespace
