' Maps login attempt records to the LoginTracking table, keyed on a bigint identity Id. Most
' columns are required flags and text. Only UserId, UnlockTimestamp and PasswordChangeLogID may be
' NULL.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class LoginTrackingEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.LoginTrackingEntity)

#Region "Constructors"
        Public Sub New()
            ToTable("LoginTracking")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.LoginTrackingEntity) x.Id)

            ' With bigint identity, the database assigns the value on insert and EF reads it back
            ' into Id. This gives a far larger range than an int key.
            [Property](Function(x As LoginTrackingEntity) x.Id).HasColumnName("ID").IsRequired.HasColumnType("bigint").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            [Property](Function(x As LoginTrackingEntity) x.UserId).HasColumnName("UserId").IsOptional.HasColumnType("int")
            [Property](Function(x As LoginTrackingEntity) x.Username).HasColumnName("Username").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' IP text may be up to 25 characters here, longer than the 15 and 16 allowed in the
            ' GIS maps.
            [Property](Function(x As LoginTrackingEntity) x.IpAddress).HasColumnName("IPAddress").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
            [Property](Function(x As LoginTrackingEntity) x.CausedLock).HasColumnName("CausedLock").IsRequired.HasColumnType("bit")
            [Property](Function(x As LoginTrackingEntity) x.ValidCredentials).HasColumnName("ValidCredentials").IsRequired.HasColumnType("bit")
            [Property](Function(x As LoginTrackingEntity) x.WasLoggedIn).HasColumnName("WasLoggedIn").IsRequired.HasColumnType("bit")
            [Property](Function(x As LoginTrackingEntity) x.Timestamp).HasColumnName("Timestamp").IsRequired.HasColumnType("datetime")
            [Property](Function(x As LoginTrackingEntity) x.UnlockedByAdmin).HasColumnName("UnlockedByAdmin").IsRequired.HasColumnType("bit")
            [Property](Function(x As LoginTrackingEntity) x.UnlockTimestamp).HasColumnName("UnlockTimestamp").IsOptional.HasColumnType("datetime")
            ' PasswordChangeLogID is bigint, matching the type of the PasswordChangeLog Id key,
            ' though no relationship is configured here.
            [Property](Function(x As LoginTrackingEntity) x.PasswordChangeLogId).HasColumnName("PasswordChangeLogID").IsOptional.HasColumnType("bigint")
            [Property](Function(x As LoginTrackingEntity) x.FailedDueToLock).HasColumnName("FailedDueToLock").IsRequired.HasColumnType("bit")
            ' UnlockedByUserName is required while UnlockTimestamp is optional, so every row must
            ' supply a non-null value here of up to 50 non-Unicode characters.
            [Property](Function(x As LoginTrackingEntity) x.UnlockedByUserName).HasColumnName("UnlockedByUserName").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)


        End Sub
#End Region
    End Class
End Namespace
