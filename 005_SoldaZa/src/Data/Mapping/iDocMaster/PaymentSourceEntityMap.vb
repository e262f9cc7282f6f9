' Maps PaymentSourceEntity onto the PaymentSources table, fixing the table name, key, and each
' column's name, SQL type, nullability and length. All setup happens in the constructor and
' applies once an instance is added to a model builder's configurations.
Option Infer On

Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Data.Entity
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
Public Class PaymentSourceEntityMap
    Inherits EntityTypeConfiguration(Of PaymentSourceEntity)

    Public Sub New()
        ' Table
        Me.ToTable("PaymentSources")

        ' Primary Key
        Me.HasKey(Function(t) t.Id)

        '' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.AccountId).HasColumnName("AccountID").IsRequired().HasColumnType("int")
        Me.Property(Function(x) x.Type).HasColumnName("Type").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(16)
        ' This is a fixed-length nchar(20) column, so a shorter value is stored padded with
        ' trailing spaces and reads back as 20 characters.
        Me.Property(Function(x) x.MaskedNumber).HasColumnName("MaskedNumber").IsOptional().IsFixedLength().HasColumnType("nchar").HasMaxLength(20)
        Me.Property(Function(x) x.Expiration).HasColumnName("Expiration").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
        Me.Property(Function(x) x.Valid).HasColumnName("Valid").IsOptional().HasColumnType("bit")
        ' Default is a reserved word in SQL, so hand-written queries against this column must
        ' bracket its name.
        Me.Property(Function(x) x.Default).HasColumnName("Default").IsOptional().HasColumnType("bit")
        Me.Property(Function(x) x.AuthNetPaymentProfileId).HasColumnName("AuthNetPaymentProfileID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.LastVerified).HasColumnName("LastVerified").IsOptional().HasColumnType("datetime")
    End Sub
End Class
End Namespace
