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
Public Class TitleOdometerFlagEntityMap
    Inherits EntityTypeConfiguration(Of TitleOdometerFlagEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataEntity Or ExcludeFromCodeCoverageReasons.ConfigurationFile)>
    Public Sub New()
        ' The layout matches the make and model tables. Only the Code length differs.
        ToTable("TitleOdometerFlags")
        HasKey(Function(x As TitleOdometerFlagEntity) x.Id)
        [Property](Function(x As TitleOdometerFlagEntity) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        ' Code holds at most two non-Unicode characters, so a three-character code fails
        ' validation on save.
        [Property](Function(x As TitleOdometerFlagEntity) x.Code).HasColumnName("Code").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(2)
        [Property](Function(x As TitleOdometerFlagEntity) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
        ' Active allows NULL, so a flag with no value is neither active nor inactive.
        [Property](Function(x As TitleOdometerFlagEntity) x.Active).HasColumnName("Active").IsOptional().HasColumnType("bit")
    End Sub

End Class
End Namespace
