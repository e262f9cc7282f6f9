' Describes to Entity Framework how CountyServerInfoEntity is stored in the CountyServerInfo
' table: the key, column names, SQL types, lengths and which values the database generates. The
' constructor records every setting, and EF applies them when the context builds its model. A
' change here must match the real table schema, or queries and inserts will fail.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities.ApexProducts

Namespace Data.Mapping.ApexProducts
<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotSpecified)>
Public Class CountyServerInfoEntityMap
  Inherits EntityTypeConfiguration(Of CountyServerInfoEntity)
  Public Sub New()
    ' Id is the key EF uses to track and update rows. Because it is an identity column, the
    ' database assigns it on insert and EF reads the new value back after saving, so a value set
    ' in code before the insert is not sent.
    Me.HasKey(Function(t) t.Id)
    Me.ToTable("CountyServerInfo")
    Me.Property(Function(t) t.Id) _
        .HasColumnName("ID") _
        .IsRequired() _
        .HasColumnType("bigint") _
        .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)

    Me.Property(Function(t) t.CountyId) _
        .HasColumnName("CountyID") _
        .IsRequired() _
        .HasColumnType("int")

    Me.Property(Function(t) t.SQLServerName) _
        .HasColumnName("SQLServerName") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(50)

    Me.Property(Function(t) t.SQLServerVersion) _
        .HasColumnName("SQLServerVersion") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(350)

    Me.Property(Function(t) t.OS) _
        .HasColumnName("OS") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(100)

    Me.Property(Function(t) t.DPServerVersion) _
        .HasColumnName("DPServerVersion") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(25)

    Me.Property(Function(t) t.Memory) _
        .HasColumnName("Memory") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(25)

    Me.Property(Function(t) t.CPU) _
        .HasColumnName("CPU") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(250)

    Me.Property(Function(t) t.FreeDiskSpace) _
        .HasColumnName("FreeDiskSpace") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(250)

    ' The property LastRunDateTime is stored in a column named DateStamp. LINQ queries use the
    ' property name, but raw SQL must use the column name.
    Me.Property(Function(t) t.LastRunDateTime) _
        .HasColumnName("DateStamp") _
        .IsRequired() _
        .HasColumnType("datetime")

    Me.Property(Function(t) t.ServerName) _
        .HasColumnName("ServerName") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(50)

    ' A max length of 15 fits dotted IPv4 text such as 255.255.255.255. A longer string fails EF
    ' validation on save.
    Me.Property(Function(t) t.ServerIP) _
        .HasColumnName("ServerIP") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(15)
  End Sub
End Class
End Namespace
