Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports System.ComponentModel.DataAnnotations.Schema
Namespace Data.Mapping
''' <summary>
''' ***ATTENTION DEVELOPER***
''' 
''' The menu options:
''' Project -> Add Entity Classes...
''' and
''' Project -> Update Entity Classes...
''' will overwrite any code that exists in this file. Backup any modifications
''' before running either of those menu options.
'''
''' </summary>
Public Class UserStampEntityMap
    Inherits EntityTypeConfiguration(Of UserStampEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataEntity Or ExcludeFromCodeCoverageReasons.ConfigurationFile)>
    Public Sub New()
        ToTable("UserStamps")
        HasKey(Function(x As UserStampEntity) x.Id)
        [Property](Function(x As UserStampEntity) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        ' UserId is nullable, so a stamp row may exist without a user.
        [Property](Function(x As UserStampEntity) x.UserId).HasColumnName("UserID").IsOptional().HasColumnType("int")
        ' Filename holds up to 150 non-Unicode characters, and a longer path fails validation on
        ' save.
        [Property](Function(x As UserStampEntity) x.Filename).HasColumnName("Filename").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
    End Sub

End Class
End Namespace
