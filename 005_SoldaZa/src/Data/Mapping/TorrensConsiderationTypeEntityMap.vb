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
Public Class TorrensConsiderationTypeEntityMap
    Inherits EntityTypeConfiguration(Of TorrensConsiderationTypeEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataEntity Or ExcludeFromCodeCoverageReasons.ConfigurationFile)>
    Public Sub New()
        ToTable("TorrensConsiderationTypes")
        ' The key is ConsiderationId rather than Id as in the title tables, so queries and lookups
        ' must use this name.
        HasKey(Function(x As TorrensConsiderationTypeEntity) x.ConsiderationId)
        [Property](Function(x As TorrensConsiderationTypeEntity) x.ConsiderationId).HasColumnName("ConsiderationID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        ' Name is varchar, so characters outside the column's code page may not be stored as
        ' typed.
        [Property](Function(x As TorrensConsiderationTypeEntity) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
        [Property](Function(x As TorrensConsiderationTypeEntity) x.Active).HasColumnName("Active").IsOptional().HasColumnType("bit")
    End Sub

End Class
End Namespace
