' Entity Framework configuration that maps UserDashboardWidgetEntity to the UserDashboardWidgets
' table. It sets a bigint identity key, bigint dashboard and widget IDs, an optional user ID, a
' required document name and two int display positions.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity.ModelConfiguration
Imports System.Data.Entity.ModelConfiguration.Configuration.Conventions
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums


Namespace Data.Mapping
Public Class UserDashboardWidgetsEntityMap
    Inherits EntityTypeConfiguration(Of UserDashboardWidgetEntity)

    <ExcludeFromCodeCoverage>
    Public Sub New()
        ' Primary Key
        HasKey(Function(x) x.Id)
        ' Table
        ToTable("UserDashboardWidgets")
        ' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired.HasColumnType("bigint").HasDatabaseGeneratedOption(Schema.DatabaseGeneratedOption.Identity) ' PK
        ' DashboardId is a bigint to match the bigint key in the Dashboards mapping; only the
        ' column is mapped here, with no relationship configured.
        Me.Property(Function(x) x.DashboardId).HasColumnName("DashboardId").IsRequired.HasColumnType("bigint")
        Me.Property(Function(x) x.UserId).HasColumnName("UserID").IsOptional.HasColumnType("int")
        Me.Property(Function(x) x.WidgetId).HasColumnName("WidgetId").IsRequired.HasColumnType("bigint")
        Me.Property(Function(x) x.DocumentName).HasColumnName("DocumentName").IsRequired.IsUnicode(False).HasColumnType("varchar")
        Me.Property(Function(x) x.DisplayStack).HasColumnName("DisplayStack").IsRequired.HasColumnType("int")
        ' DisplayStack and DisplayIndex are both required ints, so every widget row stores both
        ' position values.
        Me.Property(Function(x) x.DisplayIndex).HasColumnName("DisplayIndex").IsRequired.HasColumnType("int")
    End Sub
End Class
End Namespace
