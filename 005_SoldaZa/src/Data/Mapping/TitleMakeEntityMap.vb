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
Public Class TitleMakeEntityMap
    Inherits EntityTypeConfiguration(Of TitleMakeEntity)

    ''' <summary>
    ''' The exclusion reasons are flags combined with Or, so both the data-entity and the
    ''' configuration-file reasons apply.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataEntity Or ExcludeFromCodeCoverageReasons.ConfigurationFile)>
    Public Sub New()
        ToTable("TitleMakes")
        HasKey(Function(x As TitleMakeEntity) x.Id)
        ' Identity means the database assigns ID on insert and EF reads it back after SaveChanges.
        ' A value set beforehand is not written.
        [Property](Function(x As TitleMakeEntity) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        ' Code is limited to six non-Unicode characters, and EF validation rejects a longer value
        ' on save.
        [Property](Function(x As TitleMakeEntity) x.Code).HasColumnName("Code").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(6)
        [Property](Function(x As TitleMakeEntity) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
        [Property](Function(x As TitleMakeEntity) x.Active).HasColumnName("Active").IsOptional().HasColumnType("bit")
    End Sub

End Class
End Namespace
