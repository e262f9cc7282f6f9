' Maps payment types to the PaymentTypes table. PaymentTypeID is the key, Name, Reference and
' AccountNumber get length limits, and every property is tied to a named column.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

  Public Class PaymentTypeEntityMap
    Inherits EntityTypeConfiguration(Of PaymentTypeEntity)

    <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
    Public Sub New()

      'Primary Key
      Me.HasKey(Function(t) t.PaymentTypeID)

      'Properties
      Me.Property(Function(t) t.Name).HasMaxLength(12)
      ' Name allows at most 12 characters, so a 13-character name fails validation when saved.
      ' Reference allows 25 and AccountNumber allows 20.
      Me.Property(Function(t) t.Reference).HasMaxLength(25)
      Me.Property(Function(t) t.AccountNumber).HasMaxLength(20)
      Me.ToTable("PaymentTypes")

      'Table & Column Mappings
      Me.Property(Function(t) t.PaymentTypeID).HasColumnName("PaymentTypeID")
      Me.Property(Function(t) t.Name).HasColumnName("Name")
      Me.Property(Function(t) t.Reference).HasColumnName("Reference")
      Me.Property(Function(t) t.OnAccount).HasColumnName("OnAccount")
      ' ReferenceRequired and IsRefund map to the shorter columns RefRequired and Refund, so raw
      ' SQL and reports have to use the column names, not the property names.
      Me.Property(Function(t) t.ReferenceRequired).HasColumnName("RefRequired")
      Me.Property(Function(t) t.ChargeDefault).HasColumnName("ChargeDefault")
      Me.Property(Function(t) t.NonChargeDefault).HasColumnName("NonChargeDefault")
      Me.Property(Function(t) t.IsRefund).HasColumnName("Refund")
      Me.Property(Function(t) t.DefaultRefund).HasColumnName("DefaultRefund")
      Me.Property(Function(t) t.NegativeRevenue).HasColumnName("NegativeRevenue")
      Me.Property(Function(t) t.AccountNumber).HasColumnName("AccountNumber")

    End Sub

  End Class

End Namespace
