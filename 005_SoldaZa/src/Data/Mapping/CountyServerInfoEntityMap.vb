' Tells Entity Framework how a server information record is stored in the CountyServerInfo table:
' a bigint identity key, an int county reference, and required non-Unicode text columns, each
' capped at a fixed length. The class holds only configuration. The constructor applies every rule
' once, when EF builds its model, and nothing here runs per query.
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.None)>
Public Class CountyServerInfoEntityMap
    Inherits EntityTypeConfiguration(Of CountyServerInfoEntity)


    Public Sub New()
        Me.HasKey(Function(x) x.Id)
        Me.ToTable("CountyServerInfo")

        ' EF leaves ID out of inserts and fills it from the database-generated value after saving,
        ' so any value set in code before the first save is not written.
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("bigint").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.CountyId).HasColumnName("CountyID").IsRequired().HasColumnType("int")
        Me.Property(Function(x) x.SQLServerName).HasColumnName("SQLServerName").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        Me.Property(Function(x) x.SQLServerVersion).HasColumnName("SQLServerVersion").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(350)
        Me.Property(Function(x) x.OS).HasColumnName("OS").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
        Me.Property(Function(x) x.DPServerVersion).HasColumnName("DPServerVersion").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
        Me.Property(Function(x) x.Memory).HasColumnName("Memory").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
        Me.Property(Function(x) x.CPU).HasColumnName("CPU").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
        Me.Property(Function(x) x.FreeDiskSpace).HasColumnName("FreeDiskSpace").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
        ' The LastRunDateTime property is stored in a column named DateStamp, so raw SQL against
        ' this table must use that column name rather than the property name.
        Me.Property(Function(x) x.LastRunDateTime).HasColumnName("DateStamp").IsRequired().HasColumnType("datetime")
        Me.Property(Function(x) x.ServerName).HasColumnName("ServerName").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        Me.Property(Function(x) x.ServerIP).HasColumnName("ServerIP").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)

    End Sub
End Class
End Namespace
