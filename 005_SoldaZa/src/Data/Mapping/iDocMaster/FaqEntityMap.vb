' Maps FAQ entries to the FAQ table with an identity Id key and optional question, answer and sort
' columns.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class FaqEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.FaqEntity)
#Region "Constructors"
        Public Sub New()
            ToTable("FAQ")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.FaqEntity) x.Id)

            [Property](Function(x As FaqEntity) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            [Property](Function(x As FaqEntity) x.Question).HasColumnName("Question").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(512)
            ' Answers may run to 2048 non-Unicode characters, four times the 512 allowed for
            ' questions. Longer text fails EF validation on save.
            [Property](Function(x As FaqEntity) x.Answer).HasColumnName("Answer").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(2048)
            ' Sort is a nullable int, so a row may have no sort value.
            [Property](Function(x As FaqEntity) x.Sort).HasColumnName("Sort").IsOptional.HasColumnType("int")
        End Sub
#End Region
    End Class
End Namespace
