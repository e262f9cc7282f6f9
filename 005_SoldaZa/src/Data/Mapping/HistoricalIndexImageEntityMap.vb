Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums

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
Public Class HistoricalIndexImageEntityMap
    Inherits EntityTypeConfiguration(Of HistoricalIndexImageEntity)

    ''' <summary>
    ''' This passes ExcludeFromCodeCoverageReasons.None rather than the DataEntity and
    ''' ConfigurationFile flags used by other maps.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.None)>
    Public Sub New()

        ' Primary Key
        Me.HasKey(Function(t) t.HistoricalIndexImageId)

        ' Properties
        Me.Property(Function(t) t.HistoricalIndexListingId).IsRequired

        ' Only the listing id and page number are required. RelativePath and FileName get no
        ' length or nullability, so conventions apply to them.
        Me.Property(Function(t) t.PageNumber).IsRequired

        ' Table & Column Mappings
        Me.ToTable("HistoricalIndexImages")
        Me.Property(Function(t) t.HistoricalIndexImageId).HasColumnName("HistoricalIndexImageId")
        Me.Property(Function(t) t.HistoricalIndexListingId).HasColumnName("HistoricalIndexListingId")
        Me.Property(Function(t) t.RelativePath).HasColumnName("RelativePath")
        Me.Property(Function(t) t.FileName).HasColumnName("FileName")
        Me.Property(Function(t) t.PageNumber).HasColumnName("PageNumber")
    End Sub
End Class
End Namespace
