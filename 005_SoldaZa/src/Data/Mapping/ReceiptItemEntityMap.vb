' Maps ReceiptItemEntity onto the ReceiptItems table. Each line item carries receipt, document,
' instrument and department IDs, plus a description capped at 50 characters, a charge total, a
' sort order and the OverrideCharges and NoCharges columns.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class ReceiptItemEntityMap
        Inherits EntityTypeConfiguration(Of ReceiptItemEntity)
        <ExcludeFromCodeCoverage()>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.ReceiptItemId)

            ' Properties
            Me.Property(Function(t) t.Description).HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("ReceiptItems")
            Me.Property(Function(t) t.ReceiptItemId).HasColumnName("ReceiptItemID")
            Me.Property(Function(t) t.ReceiptId).HasColumnName("ReceiptID")
            ' DocumentId maps to DocID as it does in Parties, while DepartmentId keeps its full
            ' column name here, unlike DeptID in Options. No relationships are configured for any
            ' of these IDs in this map.
            Me.Property(Function(t) t.DocumentId).HasColumnName("DocID")
            Me.Property(Function(t) t.InstrumentId).HasColumnName("InstrumentID")
            Me.Property(Function(t) t.Description).HasColumnName("Description")
            Me.Property(Function(t) t.ChargeTotal).HasColumnName("ChargeTotal")
            Me.Property(Function(t) t.SortOrder).HasColumnName("SortOrder")
            Me.Property(Function(t) t.DepartmentId).HasColumnName("DepartmentID")
            Me.Property(Function(t) t.OverrideCharges).HasColumnName("OverrideCharges")
            Me.Property(Function(t) t.NoCharges).HasColumnName("NoCharges")
        End Sub
    End Class
End Namespace
