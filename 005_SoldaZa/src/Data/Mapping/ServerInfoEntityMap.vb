Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps ServerInfoEntity to the ServerInfo table.
    ''' </summary>
    Public Class ServerInfoEntityMap
        Inherits EntityTypeConfiguration(Of ServerInfoEntity)

        ''' <summary>
        ''' Maps a server-description row: an identity key, then machine and database facts. All of
        ''' them are stored as nvarchar text, even memory and free disk space.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("ServerInfo")
            HasKey(Function(x) x.ServerInfoId)

            ' The property is ServerInfoId, but the column is named ID, and the database generates
            ' its value.
            Me.Property(Function(x) x.ServerInfoId).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.ServerName).HasColumnName("ServerName").IsRequired().HasColumnType("nvarchar").HasMaxLength(100)
            Me.Property(Function(x) x.ServerIP).HasColumnName("ServerIP").IsRequired().HasColumnType("nvarchar").HasMaxLength(250)
            ' OperatingSystem is stored in the column OS.
            Me.Property(Function(x) x.OperatingSystem).HasColumnName("OS").IsRequired().HasColumnType("nvarchar").HasMaxLength(250)
            Me.Property(Function(x) x.SQLServerName).HasColumnName("SQLServerName").IsRequired().HasColumnType("nvarchar").HasMaxLength(250)
            Me.Property(Function(x) x.SQLServerVersion).HasColumnName("SQLServerVersion").IsRequired().HasColumnType("nvarchar").HasMaxLength(500)
            ' CPU allows up to 1000 characters, the widest column of this table.
            Me.Property(Function(x) x.CPU).HasColumnName("CPU").IsRequired().HasColumnType("nvarchar").HasMaxLength(1000)
            Me.Property(Function(x) x.Memory).HasColumnName("Memory").IsRequired().HasColumnType("nvarchar").HasMaxLength(250)
            Me.Property(Function(x) x.FreeDiskSpace).HasColumnName("FreeDiskSpace").IsRequired().HasColumnType("nvarchar").HasMaxLength(250)
            ' DocuProServerVersion maps to column DPServerVersion and, like DateStamp, is
            ' optional, so a row may lack either while every column above is required.
            Me.Property(Function(x) x.DocuProServerVersion).HasColumnName("DPServerVersion").IsOptional().HasColumnType("nvarchar").HasMaxLength(50)
            Me.Property(Function(x) x.DateStamp).HasColumnName("DateStamp").IsOptional().HasColumnType("datetime")
        End Sub

    End Class

End Namespace
