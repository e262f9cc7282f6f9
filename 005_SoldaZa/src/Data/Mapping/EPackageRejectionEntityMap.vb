Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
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
Public Class EPackageRejectionEntityMap
    Inherits EntityTypeConfiguration(Of EPackageRejectionEntity)

    ''' <summary>
    ''' There is no coverage exclusion attribute, so this constructor counts toward code coverage.
    ''' </summary>
    Public Sub New()
        ToTable("ePackageRejections")
        HasKey(Function(x As EPackageRejectionEntity) x.Id)
        [Property](Function(x As EPackageRejectionEntity) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        [Property](Function(x As EPackageRejectionEntity) x.EPackageId).HasColumnName("ePackageID").IsRequired().HasColumnType("int")
        ' DocumentSequence is nullable, so a rejection row may carry no document sequence.
        [Property](Function(x As EPackageRejectionEntity) x.DocumentSequence).HasColumnName("DocumentSequence").IsOptional().HasColumnType("int")
        ' eRejectionReasonID is required, but this map declares no link to eRejectionReasons.
        [Property](Function(x As EPackageRejectionEntity) x.ERejectionReasonId).HasColumnName("eRejectionReasonID").IsRequired().HasColumnType("int")
        ' The rejection text is capped at 250 non-Unicode characters.
        [Property](Function(x As EPackageRejectionEntity) x.ERejectionText).HasColumnName("eRejectionText").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
    End Sub

End Class
End Namespace
