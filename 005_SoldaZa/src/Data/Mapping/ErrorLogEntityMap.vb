' Maps the error log entity onto the ErrorLogs table. Each column has its SQL type spelled out,
' and most columns are marked required, so a log row cannot be saved with missing user, trace,
' time, exception type, message or email flag.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities
Namespace Data.Mapping
  Public Class ErrorLogEntityMap
    Inherits EntityTypeConfiguration(Of ErrorLogEntity)

#Region " Constructor "
    <ExcludeFromCodeCoverage()>
    Public Sub New()
      'Primary key
      HasKey(Function(t) t.ErrorLogId)

      ToTable("ErrorLogs")

      ' The key is a bigint identity, which allows far more rows than an int key. The database
      ' assigns it on insert.
      Me.Property(Function(t) t.ErrorLogId).HasColumnName("ErrorLogId").IsRequired().HasColumnType("bigint").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
      ' User names longer than 20 characters fail validation, so the whole error row is not saved.
      Me.Property(Function(t) t.UserName).HasColumnName("UserName").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
      ' The length is written into the type name as varchar(MAX), so no HasMaxLength is set and
      ' stack traces of any size fit.
      Me.Property(Function(t) t.StackTrace).HasColumnName("StackTrace").IsRequired().IsUnicode(False).HasColumnType("varchar(MAX)")
      Me.Property(Function(t) t.DateStamp).HasColumnName("DateStamp").IsRequired().HasColumnType("datetime")
      ' Workstation has no required rule, so it may be Nothing when a row is saved.
      Me.Property(Function(t) t.Workstation).HasColumnName("Workstation").HasColumnType("varchar")

      Me.Property(Function(t) t.ExceptionType).HasColumnName("ExceptionType").IsUnicode(False).HasColumnType("varchar").HasMaxLength(1024).IsRequired()
      Me.Property(Function(t) t.ExceptionMessage).HasColumnName("ExceptionMessage").IsUnicode(False).HasColumnType("varchar(MAX)").IsRequired()
      ' EmailSent is a required bit, so every saved row records whether a notification went out.
      Me.Property(Function(t) t.EmailSent).HasColumnName("EmailSent").HasColumnType("bit").IsRequired()

    End Sub
#End Region

  End Class


End Namespace
