' Maps the receipt entity onto the Receipts table for Entity Framework 6 code-first configuration.
' The constructor makes every mapping call: first the key and string length limits, then the table
' and one column name per property. Several properties are configured twice, once for length and
' once for column name, and EF merges those settings into a single configuration for that
' property.
Imports System.Diagnostics.CodeAnalysis
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

    Public Class ReceiptEntityMap
        Inherits EntityTypeConfiguration(Of ReceiptEntity)

        ''' <summary>
        ''' ExcludeFromCodeCoverage keeps this mapping-only constructor out of coverage reports.
        ''' ReceiptId is the key, so EF tracks, updates and deletes receipts by the ReceiptID column
        ''' alone.
        ''' </summary>
        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.ReceiptId)

            ' Properties
            Me.Property(Function(t) t.ReceiptNumber).HasMaxLength(20)

            Me.Property(Function(t) t.Type).HasMaxLength(20)

            Me.Property(Function(t) t.CustomerName).HasMaxLength(50)

            Me.Property(Function(t) t.CustomerAddressLine1).HasMaxLength(50)

            Me.Property(Function(t) t.CustomerAddressLine2).HasMaxLength(50)

            Me.Property(Function(t) t.CustomerCity).HasMaxLength(50)

            ' HasMaxLength limits are checked by EF validation on SaveChanges. A CustomerState of
            ' "TEX" has three characters, over the limit of 2, so the save throws a validation
            ' error and nothing reaches the database.
            Me.Property(Function(t) t.CustomerState).HasMaxLength(2)

            Me.Property(Function(t) t.CustomerZip).HasMaxLength(10)

            Me.Property(Function(t) t.ReturnName).HasMaxLength(50)

            Me.Property(Function(t) t.ReturnAddressLine1).HasMaxLength(50)

            Me.Property(Function(t) t.ReturnAddressLine2).HasMaxLength(50)

            Me.Property(Function(t) t.ReturnCity).HasMaxLength(50)

            Me.Property(Function(t) t.ReturnState).HasMaxLength(2)

            Me.Property(Function(t) t.ReturnZip).HasMaxLength(10)

            ' Memo gets no length limit here, so EF validation accepts any length for it.
            Me.Property(Function(t) t.CustomerEmail).HasMaxLength(100)

            ' Table & Column Mappings
            Me.ToTable("Receipts")
            ' Column names follow the database rather than the property names, for example
            ' ReceiptId maps to ReceiptID. A renamed column needs only its string changed here,
            ' and the lambdas keep the property side tied to the entity.
            Me.Property(Function(t) t.ReceiptId).HasColumnName("ReceiptID")
            Me.Property(Function(t) t.CashDrawerId).HasColumnName("CashDrawerID")
            Me.Property(Function(t) t.UserId).HasColumnName("UserID")
            Me.Property(Function(t) t.ReceiptNumber).HasColumnName("ReceiptNumber")
            Me.Property(Function(t) t.Type).HasColumnName("Type")
            Me.Property(Function(t) t.ReceiptDateTime).HasColumnName("ReceiptDateTime")
            Me.Property(Function(t) t.CustomerId).HasColumnName("CustomerID")
            Me.Property(Function(t) t.CustomerName).HasColumnName("CustomerName")
            Me.Property(Function(t) t.CustomerAddressLine1).HasColumnName("CustomerAdd1")
            Me.Property(Function(t) t.CustomerAddressLine2).HasColumnName("CustomerAdd2")
            Me.Property(Function(t) t.CustomerCity).HasColumnName("CustomerCity")
            Me.Property(Function(t) t.CustomerState).HasColumnName("CustomerState")
            Me.Property(Function(t) t.CustomerZip).HasColumnName("CustomerZip")
            Me.Property(Function(t) t.Memo).HasColumnName("Memo")
            Me.Property(Function(t) t.ReturnName).HasColumnName("ReturnName")
            Me.Property(Function(t) t.ReturnAddressLine1).HasColumnName("ReturnAdd1")
            Me.Property(Function(t) t.ReturnAddressLine2).HasColumnName("ReturnAdd2")
            Me.Property(Function(t) t.ReturnCity).HasColumnName("ReturnCity")
            Me.Property(Function(t) t.ReturnState).HasColumnName("ReturnState")
            Me.Property(Function(t) t.ReturnZip).HasColumnName("ReturnZip")
            Me.Property(Function(t) t.Void).HasColumnName("Void")
            Me.Property(Function(t) t.Printed).HasColumnName("Printed")
            Me.Property(Function(t) t.Changed).HasColumnName("Changed")
            Me.Property(Function(t) t.CreateDateTime).HasColumnName("CreateDateTime")
            ' IsERecorded, EVendorId and EPackageId map to columns spelled eRecorded, eVendorID
            ' and ePackageID.
            Me.Property(Function(t) t.IsERecorded).HasColumnName("eRecorded")
            Me.Property(Function(t) t.EVendorId).HasColumnName("eVendorID")
            Me.Property(Function(t) t.EPackageId).HasColumnName("ePackageID")
            Me.Property(Function(t) t.CustomerEmail).HasColumnName("CustomerEmail")
            Me.Property(Function(t) t.LastModDateTime).HasColumnName("LastModDateTime")
        End Sub

    End Class
End Namespace
