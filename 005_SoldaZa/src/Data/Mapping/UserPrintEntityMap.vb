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
Public Class UserPrintEntityMap
    Inherits EntityTypeConfiguration(Of UserPrintEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataEntity Or ExcludeFromCodeCoverageReasons.ConfigurationFile)>
    Public Sub New()
        ToTable("UserPrints")
        HasKey(Function(x As UserPrintEntity) x.UserPrintId)
        ' Every column in this table is required, so a print row without a page, timestamp or
        ' workstation is rejected on save.
        [Property](Function(x As UserPrintEntity) x.UserPrintId).HasColumnName("UserPrintID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        [Property](Function(x As UserPrintEntity) x.UserId).HasColumnName("UserID").IsRequired().HasColumnType("int")
        ' The property is DocumentId but the column is DocID. Renaming either side must keep this
        ' mapping in step.
        [Property](Function(x As UserPrintEntity) x.DocumentId).HasColumnName("DocID").IsRequired().HasColumnType("int")
        [Property](Function(x As UserPrintEntity) x.Page).HasColumnName("Page").IsRequired().HasColumnType("int")
        [Property](Function(x As UserPrintEntity) x.DateStamp).HasColumnName("DateStamp").IsRequired().HasColumnType("datetime")
        ' WorkStation is capped at 75 characters. A longer machine name fails validation instead
        ' of being cut.
        [Property](Function(x As UserPrintEntity) x.WorkStation).HasColumnName("WorkStation").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(75)
    End Sub

End Class
End Namespace
