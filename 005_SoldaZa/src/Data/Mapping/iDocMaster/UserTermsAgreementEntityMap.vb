Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
Public Class UserTermsAgreementEntityMap
    Inherits EntityTypeConfiguration(Of UserTermsAgreementEntity)

    ''' <summary>
    ''' Maps UserTermsAgreementEntity onto UserTermsAgreements. Only the identity key is mapped: no other column of it is read
    ''' or written here.
    ''' </summary>
    Public Sub New()
        ' Table
        Me.ToTable("UserTermsAgreements")

        ' Primary Key
        Me.HasKey(Function(t) t.Id)

        '' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
    End Sub
End Class
End Namespace
