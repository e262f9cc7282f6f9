' Maps the electronic package entity onto the ePackage table using Entity Framework fluent
' configuration. The constructor sets the key, required and length rules, and explicit column
' types for the two government-to-government fields, then names the table and each column.
' Repeated Property calls on one property merge into a single configuration.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities
Namespace Data.Mapping
  Public Class EPackageEntityMap
    Inherits EntityTypeConfiguration(Of EPackageEntity)

#Region " Constructor "
    <ExcludeFromCodeCoverage()>
    Public Sub New()
      'Primary key
      HasKey(Function(t) t.EPackageID)
      'Properties
      Me.Property(Function(t) t.PackageNumber).IsRequired().HasMaxLength(150)
      ' These contact and XML path fields are optional, because only the PackageNumber rule above
      ' is marked required. A longer value fails validation on save.
      Me.Property(Function(t) t.SubmitterName).HasMaxLength(50)
      Me.Property(Function(t) t.XMLRelativePath).HasMaxLength(250)
      Me.Property(Function(t) t.XMLFileName).HasMaxLength(150)
      Me.Property(Function(t) t.ContactName).HasMaxLength(50)
      Me.Property(Function(t) t.ContactType).HasMaxLength(25)
      Me.Property(Function(t) t.ContactValue).HasMaxLength(50)
      ' The file name is a required, non-Unicode varchar(100). Saving Nothing fails validation,
      ' and characters outside the column's code page cannot be stored as typed.
      Me.Property(Function(t) t.GovToGovePackageFileName).HasMaxLength(100).IsUnicode(False).HasColumnType("varchar").IsRequired()
      ' The flag maps to a required bit column, so each package row states whether it is
      ' government-to-government.
      Me.Property(Function(t) t.IsGovToGov).HasColumnType("bit").IsRequired()
      'Table
      ToTable("ePackage")
      'Columns
      Me.Property(Function(t) t.EPackageID).HasColumnName("ePackageID")
      Me.Property(Function(t) t.EVendorID).HasColumnName("eVendorID")
      Me.Property(Function(t) t.StatusID).HasColumnName("StatusID")
      Me.Property(Function(t) t.PackageNumber).HasColumnName("PackageNumber")
      Me.Property(Function(t) t.SubmitterName).HasColumnName("SubmitterName")
      Me.Property(Function(t) t.DateTimeReceived).HasColumnName("DateTimeReceived")
      Me.Property(Function(t) t.XMLRelativePath).HasColumnName("XMLRelativePath")
      Me.Property(Function(t) t.XMLFileName).HasColumnName("XMLFileName")
      Me.Property(Function(t) t.WorkflowTaskID).HasColumnName("WorkflowTaskID")
      Me.Property(Function(t) t.ContactName).HasColumnName("ContactName")
      Me.Property(Function(t) t.ContactType).HasColumnName("ContactType")
      Me.Property(Function(t) t.ContactValue).HasColumnName("ContactValue")
      Me.Property(Function(t) t.DocumentCount).HasColumnName("DocumentCount")
      Me.Property(Function(t) t.GovToGovePackageFileName).HasColumnName("GovToGovePackageFileName")
      Me.Property(Function(t) t.IsGovToGov).HasColumnName("IsGovToGov")
    End Sub
#End Region

  End Class

End Namespace
