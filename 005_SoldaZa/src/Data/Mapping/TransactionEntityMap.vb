' Maps TransactionEntity onto the Transactions table, with TransactionId as the key. Three string
' properties get length caps, and every mapped property is tied to an explicitly named column. The
' constructor does all the work through the inherited fluent API, and the order of the calls has
' no effect on the resulting model.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping

    ''' <summary>
    ''' Defines the <see cref="TransactionEntity"/> mapping against the corresponding tables
    ''' </summary>
    Public Class TransactionEntityMap
        Inherits EntityTypeConfiguration(Of TransactionEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.TransactionId)

            ' Properties
            Me.Property(Function(t) t.PaymentReference).HasMaxLength(20)
            ' PaymentReference and PaymentType are capped at 20 characters and TransactionType at
            ' 50. A 21-character payment reference is therefore rejected by validation when the
            ' context saves.
            Me.Property(Function(t) t.PaymentType).HasMaxLength(20)
            Me.Property(Function(t) t.TransactionType).HasMaxLength(50)

            ' Table and Column Mappings
            Me.ToTable("Transactions")
            Me.Property(Function(t) t.AffectsCash).HasColumnName("AffectsCash")
            ' Column names match the property names apart from the Id suffix becoming ID, for
            ' example RefTransId goes to RefTransID. The several Id columns are mapped only as
            ' plain values, with no relationships declared here.
            Me.Property(Function(t) t.TransactionId).HasColumnName("TransactionID")
            Me.Property(Function(t) t.ReceiptId).HasColumnName("ReceiptID")
            Me.Property(Function(t) t.ReceiptItemId).HasColumnName("ReceiptItemID")
            Me.Property(Function(t) t.AccountId).HasColumnName("AccountID")
            Me.Property(Function(t) t.DocumentId).HasColumnName("DocumentID")
            Me.Property(Function(t) t.FeeItemId).HasColumnName("FeeItemID")
            Me.Property(Function(t) t.RefTransId).HasColumnName("RefTransID")
            Me.Property(Function(t) t.POAReceiptId).HasColumnName("POAReceiptID")
            Me.Property(Function(t) t.Amount).HasColumnName("Amount")
            Me.Property(Function(t) t.PaymentReference).HasColumnName("PaymentReference")
            Me.Property(Function(t) t.PaymentType).HasColumnName("PaymentType")
            Me.Property(Function(t) t.TransactionType).HasColumnName("TransactionType")
            Me.Property(Function(t) t.Void).HasColumnName("Void")
            Me.Property(Function(t) t.ReceiptVoid).HasColumnName("ReceiptVoid")
            Me.Property(Function(t) t.CreatedDateStamp).HasColumnName("CreatedDateStamp")
            Me.Property(Function(t) t.Private).HasColumnName("Private")
        End Sub

    End Class

End Namespace
