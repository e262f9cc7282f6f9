' Maps password change entries to the PasswordChangeLog table with a bigint identity key. Every
' column is required.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class PasswordChangeLogEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.PasswordChangeLogEntity)
#Region "Constructors"
        Public Sub New()
            ToTable("PasswordChangeLog")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.PasswordChangeLogEntity) x.Id)

            [Property](Function(x As PasswordChangeLogEntity) x.Id).HasColumnName("ID").IsRequired.HasColumnType("bigint").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' UserID is a required int, so each entry must carry a user id.
            [Property](Function(x As PasswordChangeLogEntity) x.UserId).HasColumnName("UserID").IsRequired.HasColumnType("int")
            [Property](Function(x As PasswordChangeLogEntity) x.Timestamp).HasColumnName("Timestamp").IsRequired.HasColumnType("datetime")
            ' nchar(64) is fixed-length Unicode, so SQL Server pads shorter values with trailing
            ' spaces. A value read back is always 64 characters and may not compare equal to the
            ' string that was saved.
            [Property](Function(x As PasswordChangeLogEntity) x.NewPassword).HasColumnName("NewPassword").IsRequired.IsFixedLength.HasColumnType("nchar").HasMaxLength(64)
        End Sub
#End Region
    End Class
End Namespace
