' Maps county field settings to the CountyFields table with an identity Id key. Every column
' except Id accepts NULL.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class CountyFieldEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.CountyFieldEntity)
#Region "Constructors"
        Public Sub New()
            ToTable("CountyFields")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.CountyFieldEntity) x.Id)

            [Property](Function(x As CountyFieldEntity) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' FieldID and CountyID are plain nullable int columns. This map declares no
            ' relationship for them, so EF does not check that they match a Fields or Counties
            ' row.
            [Property](Function(x As CountyFieldEntity) x.FieldId).HasColumnName("FieldID").IsOptional.HasColumnType("int")
            [Property](Function(x As CountyFieldEntity) x.CountyId).HasColumnName("CountyID").IsOptional.HasColumnType("int")
            ' EF validation caps DisplayName at 50 non-Unicode characters.
            [Property](Function(x As CountyFieldEntity) x.DisplayName).HasColumnName("DisplayName").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            [Property](Function(x As CountyFieldEntity) x.Visible).HasColumnName("Visible").IsOptional.HasColumnType("bit")
        End Sub
#End Region
    End Class
End Namespace
