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
Public Class TitleModelEntityMap
    Inherits EntityTypeConfiguration(Of TitleModelEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataEntity Or ExcludeFromCodeCoverageReasons.ConfigurationFile)>
    Public Sub New()
        ' This is the same shape as TitleMakes, but Code is capped at 5 and Name at 40, so a
        ' six-character make code would not fit here.
        ToTable("TitleModels")
        HasKey(Function(x As TitleModelEntity) x.Id)
        [Property](Function(x As TitleModelEntity) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        [Property](Function(x As TitleModelEntity) x.Code).HasColumnName("Code").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(5)
        [Property](Function(x As TitleModelEntity) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(40)
        ' Active is a nullable bit, so readers must handle NULL as well as true and false.
        [Property](Function(x As TitleModelEntity) x.Active).HasColumnName("Active").IsOptional().HasColumnType("bit")
    End Sub

End Class
End Namespace
