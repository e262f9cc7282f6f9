' Maps CountyWorkstationDetailEntity to the CountyWorkstationDetails table, with one fluent chain
' per property giving its column name, SQL type, length and nullability. The properties up to
' LastRunDateTime are marked required. The ones after it have no IsRequired call, so as strings
' they stay nullable columns, and EF accepts them as null on save.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities.ApexProducts

Namespace Data.Mapping.ApexProducts
Public Class CountyWorkstationDetailEntityMap
    Inherits EntityTypeConfiguration(Of CountyWorkstationDetailEntity)
  
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotSpecified)>
    Public Sub New()
      ' Primary Key
      Me.HasKey(Function(t) t.Id)
      Me.ToTable("CountyWorkstationDetails")

      ' Properties
        Me.Property(Function(t) t.Id).HasColumnName("ID").IsRequired.HasColumnType("bigint").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(t) t.CountyId).HasColumnName("CountyID").IsRequired.HasColumnType("int")
        ' Each varchar length is also the EF validation limit. For example, a WorkstationName or
        ' WindowsUser of 26 characters fails on save rather than being cut short.
        Me.Property(Function(t) t.WorkstationName).HasColumnName("WorkstationName").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
        Me.Property(Function(t) t.WindowsUser).HasColumnName("WindowsUser").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
        Me.Property(Function(t) t.OS).HasColumnName("OS").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
        Me.Property(Function(t) t.Memory).HasColumnName("Memory").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
        Me.Property(Function(t) t.CPU).HasColumnName("CPU").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
        Me.Property(Function(t) t.IsInternetConnected).HasColumnName("IsInternetConnected").IsRequired.HasColumnType("bit")
        Me.Property(Function(t) t.DPVersion).HasColumnName("DPVersion").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        Me.Property(Function(t) t.FirstRunDateTime).HasColumnName("FirstRunDateTime").IsRequired.HasColumnType("datetime")
        ' LastRunDateTime lives in a column called DateStamp, while FirstRunDateTime keeps its own
        ' name, so the two timestamps are easy to mix up in raw SQL.
        Me.Property(Function(t) t.LastRunDateTime).HasColumnName("DateStamp").IsRequired.HasColumnType("datetime")
        Me.Property(Function(t) t.ScreenResolution).HasColumnName("ScreenResolution").IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
        ' The property and the column both use the spelling CPUArchitechture, so renaming either
        ' one breaks the mapping or the queries. Only 3 characters are allowed.
        Me.Property(Function(t) t.CPUArchitechture).HasColumnName("CPUArchitechture").IsUnicode(False).HasColumnType("varchar").HasMaxLength(3)
        Me.Property(Function(t) t.ComputerDescription).HasColumnName("ComputerDescription").IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
        Me.Property(Function(t) t.Domain).HasColumnName("Domain").IsUnicode(False).HasColumnType("varchar").HasMaxLength(255)
        Me.Property(Function(t) t.MaxDotNet).HasColumnName("MaxDotNet").IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        Me.Property(Function(t) t.ShellVersion).HasColumnName("ShellVersion").IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)

    End Sub
  End Class
End Namespace
