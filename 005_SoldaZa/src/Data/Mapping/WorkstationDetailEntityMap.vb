' Maps workstation detail records to the WorkstationDetails table with the Entity Framework fluent
' API. The constructor runs in two passes over the same properties. The first pass sets the key
' and each string's required flag and length. The second pass names every column. Calling Property
' again on the same member returns the same configuration, so each column ends up with both its
' facets and its name. The settings take effect only once an instance is added to a model
' builder's configurations.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration

Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities

Namespace Data.Mapping

    Public Class WorkstationDetailEntityMap
        Inherits EntityTypeConfiguration(Of WorkstationDetailEntity)


        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Constructor)>
        Sub New()
            'Primary Key
            Me.HasKey(Function(t) t.ID)

            ' Required strings become NOT NULL columns. Entity Framework validation rejects a null
            ' or over-length value on save before any SQL is sent: a 26-character workstation name
            ' fails here.
            Me.Property(Function(t) t.WorkstationName).IsRequired().HasMaxLength(25)
            Me.Property(Function(t) t.WindowsUser).IsRequired().HasMaxLength(25)
            Me.Property(Function(t) t.OperatingSystem).IsRequired().HasMaxLength(100)
            Me.Property(Function(t) t.Memory).IsRequired().HasMaxLength(25)
            Me.Property(Function(t) t.CPU).IsRequired().HasMaxLength(250)
            Me.Property(Function(t) t.DocuProVersion).IsRequired().HasMaxLength(15)
            Me.Property(Function(t) t.ScreenResolution).IsRequired().HasMaxLength(250)
            ' Three characters is enough for values such as "x64" or "x86"; a longer architecture
            ' string fails validation.
            Me.Property(Function(t) t.CPUArchitechture).IsRequired.HasMaxLength(3)
            Me.Property(Function(t) t.ComputerDescription).IsRequired().HasMaxLength(150)
            Me.Property(Function(t) t.Domain).IsRequired().HasMaxLength(50)
            ' IsUnicode(False) makes this and the next column varchar instead of nvarchar, so only
            ' non-Unicode text is stored exactly.
            Me.Property(Function(t) t.MaxDotNet).IsRequired().HasMaxLength(15).IsUnicode(False)
            Me.Property(Function(t) t.ShellVersion).IsRequired().HasMaxLength(15).IsUnicode(False)
            ' Computed means Entity Framework never writes this column on insert or update and
            ' reads the database's value back after saving, so setting it in code has no effect on
            ' the row.
            Me.Property(Function(t) t.FirstRunDateTime).HasDatabaseGeneratedOption(DatabaseGeneratedOption.Computed)
            ' Table & Column Mappings
            Me.ToTable("WorkstationDetails")
            Me.Property(Function(t) t.ID).HasColumnName("ID")
            Me.Property(Function(t) t.WorkstationName).HasColumnName("WorkstationName")
            Me.Property(Function(t) t.WindowsUser).HasColumnName("WindowsUser")
            ' These column names differ from the property names: OperatingSystem maps to "OS" and
            ' DocuProVersion to "DPVersion", so raw SQL must use the column names.
            Me.Property(Function(t) t.OperatingSystem).HasColumnName("OS")
            Me.Property(Function(t) t.Memory).HasColumnName("Memory")
            Me.Property(Function(t) t.CPU).HasColumnName("CPU")
            Me.Property(Function(t) t.IsInternetConnected).HasColumnName("IsInternetConnected")
            Me.Property(Function(t) t.DocuProVersion).HasColumnName("DPVersion")
            Me.Property(Function(t) t.FirstRunDateTime).HasColumnName("FirstRunDateTime")
            Me.Property(Function(t) t.DateStamp).HasColumnName("DateStamp")
            Me.Property(Function(t) t.ScreenResolution).HasColumnName("ScreenResolution")
            Me.Property(Function(t) t.CPUArchitechture).HasColumnName("CPUArchitechture")
            Me.Property(Function(t) t.ComputerDescription).HasColumnName("ComputerDescription")
            Me.Property(Function(t) t.Domain).HasColumnName("Domain")
            Me.Property(Function(t) t.MaxDotNet).HasColumnName("MaxDotNet")
            Me.Property(Function(t) t.ShellVersion).HasColumnName("ShellVersion")

        End Sub

    End Class

End Namespace
