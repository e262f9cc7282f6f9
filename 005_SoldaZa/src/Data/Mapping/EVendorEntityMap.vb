' Entity Framework configuration that maps EVendorEntity to the eVendors table, keyed by
' EVendorID. It sets length caps on the text fields and a required bit column for the G2G vendor
' flag.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
Public Class EVendorEntityMap
    Inherits EntityTypeConfiguration(Of EVendorEntity)

    <ExcludeFromCodeCoverage>
    Public Sub New()

        ' Primary Key
        HasKey(Function(t) t.EVendorID)

        ' Field Properties
        Me.Property(Function(t) t.VendorName).HasMaxLength(50)
        Me.Property(Function(t) t.VendorCode).HasMaxLength(10)
        ' PaymentType is mapped as text of up to 12 characters, not as a numeric code.
        Me.Property(Function(t) t.PaymentType).HasMaxLength(12)
        Me.Property(Function(t) t.Username).HasMaxLength(100)
        Me.Property(Function(t) t.Password).HasMaxLength(100)

        ' Table & Column Mappings
        ToTable("eVendors")
        ' Only the letter case differs between the property EVendorID and the column eVendorID.
        Me.Property(Function(t) t.EVendorID).HasColumnName("eVendorID")
        Me.Property(Function(t) t.VendorName).HasColumnName("VendorName")
        Me.Property(Function(t) t.VendorCode).HasColumnName("VendorCode")
        Me.Property(Function(t) t.CustomerID).HasColumnName("CustomerID")
        Me.Property(Function(t) t.PaymentType).HasColumnName("PaymentType")
        Me.Property(Function(t) t.Username).HasColumnName("Username")
        Me.Property(Function(t) t.Password).HasColumnName("Password")
        ' IsRequired with the bit type makes IsG2GVendor a non-null column, so every row holds
        ' true or false.
        Me.Property(Function(t) t.IsG2GVendor).HasColumnName("IsG2GVendor").IsRequired.HasColumnType("bit")

    End Sub
End Class
End Namespace
