' Maps password reset keys to the PasswordResetKeys table with an int identity key. The user, key
' and expiry columns are all nullable.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class PasswordResetKeyEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.PasswordResetKeyEntity)
#Region "Constructors"
        Public Sub New()
            ToTable("PasswordResetKeys")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.PasswordResetKeyEntity) x.Id)

            [Property](Function(x As PasswordResetKeyEntity) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            [Property](Function(x As PasswordResetKeyEntity) x.UserId).HasColumnName("UserID").IsOptional.HasColumnType("int")
            ' ResetKey holds at most 10 non-Unicode characters, and longer values fail EF
            ' validation on SaveChanges.
            [Property](Function(x As PasswordResetKeyEntity) x.ResetKey).HasColumnName("ResetKey").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            ' Expires is a nullable datetime, so a row may carry no expiry at all, and code
            ' reading it has to handle the null case.
            [Property](Function(x As PasswordResetKeyEntity) x.Expires).HasColumnName("Expires").IsOptional.HasColumnType("datetime")
        End Sub
#End Region
    End Class
End Namespace
