' Configures how workstation detail records map onto the CountyWorkstationDetails table. It sets a
' bigint identity key, an int county reference, a block of required descriptive columns and a
' trailing group of columns left without IsRequired. Each string is stored as non-Unicode varchar
' with its own cap, and EF's save-time validation checks the property values against these caps.
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
Public Class CountyWorkstationDetailEntityMap
    Inherits EntityTypeConfiguration(Of CountyWorkstationDetailEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.None)>
    Public Sub New()
        Me.HasKey(Function(x) x.Id)
        Me.ToTable("CountyWorkstationDetails")

        ' ID is generated by the database on insert, so any value set in code before the first
        ' save is ignored and replaced by the generated one.
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("bigint").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.CountyId).HasColumnName("CountyID").IsRequired().HasColumnType("int")
        Me.Property(Function(x) x.WorkstationName).HasColumnName("WorkstationName").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
        Me.Property(Function(x) x.WindowsUser).HasColumnName("WindowsUser").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
        Me.Property(Function(x) x.OS).HasColumnName("OS").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
        Me.Property(Function(x) x.Memory).HasColumnName("Memory").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
        Me.Property(Function(x) x.CPU).HasColumnName("CPU").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
        Me.Property(Function(x) x.IsInternetConnected).HasColumnName("IsInternetConnected").IsRequired().HasColumnType("bit")
        Me.Property(Function(x) x.DPVersion).HasColumnName("DPVersion").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        ' Both run timestamps are required. The last one is kept in a column named DateStamp
        ' rather than one matching its property name.
        Me.Property(Function(x) x.FirstRunDateTime).HasColumnName("FirstRunDateTime").IsRequired().HasColumnType("datetime")
        Me.Property(Function(x) x.LastRunDateTime).HasColumnName("DateStamp").IsRequired().HasColumnType("datetime")
        ' These four columns carry no IsRequired call. As string properties they default to
        ' optional in EF, so rows may be saved with them null.
        Me.Property(Function(x) x.ScreenResolution).HasColumnName("ScreenResolution").IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
        ' Only three characters fit here, so a longer value fails validation on save.
        Me.Property(Function(x) x.CPUArchitechture).HasColumnName("CPUArchitechture").IsUnicode(False).HasColumnType("varchar").HasMaxLength(3)
        Me.Property(Function(x) x.ComputerDescription).HasColumnName("ComputerDescription").IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
        Me.Property(Function(x) x.Domain).HasColumnName("Domain").IsUnicode(False).HasColumnType("varchar").HasMaxLength(255)

    End Sub
End Class
End Namespace
