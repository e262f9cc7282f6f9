' Entity Framework configuration that maps DashboardEntity to the Dashboards table with fixed SQL
' column types. It sets a bigint identity key, a required non-Unicode name of up to 50 characters,
' an optional user ID, a required Shared flag and required configuration text.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity.ModelConfiguration
Imports System.Data.Entity.ModelConfiguration.Configuration.Conventions
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums


Namespace Data.Mapping
Public Class DashboardEntityMap
    Inherits EntityTypeConfiguration(Of DashboardEntity)

    <ExcludeFromCodeCoverage>
    Public Sub New()
        ' Primary Key
        HasKey(Function(x) x.Id)
        ' Table
        ToTable("Dashboards")
        ' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired.HasColumnType("bigint").HasDatabaseGeneratedOption(Schema.DatabaseGeneratedOption.Identity) ' PK
        Me.Property(Function(x) x.Name).HasColumnName("Name").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        ' IsOptional makes UserID a nullable int column, so a dashboard row may have no user.
        Me.Property(Function(x) x.UserId).HasColumnName("UserID").IsOptional.HasColumnType("int")
        ' The property and column names differ here: IsShared is stored in the Shared column.
        Me.Property(Function(x) x.IsShared).HasColumnName("Shared").IsRequired.HasColumnType("bit")
        ' IsRequired makes DashboardConfig a non-null varchar column, so a dashboard must carry
        ' configuration text when saved.
        Me.Property(Function(x) x.DashboardConfig).HasColumnName("DashboardConfig").IsRequired.IsUnicode(False).HasColumnType("varchar")
    End Sub
End Class
End Namespace
