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
Public Class ERejectionReasonEntityMap
    Inherits EntityTypeConfiguration(Of ERejectionReasonEntity)

    Public Sub New()
        ToTable("eRejectionReasons")
        HasKey(Function(x As ERejectionReasonEntity) x.ERejectionReasonId)
        ' The key column has the same name that ePackageRejections uses for its reason reference.
        [Property](Function(x As ERejectionReasonEntity) x.ERejectionReasonId).HasColumnName("eRejectionReasonID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        [Property](Function(x As ERejectionReasonEntity) x.Reason).HasColumnName("Reason").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
        ' SortOrder is nullable, so ordered lists must place reasons without a value somewhere.
        [Property](Function(x As ERejectionReasonEntity) x.SortOrder).HasColumnName("SortOrder").IsOptional().HasColumnType("int")
        [Property](Function(x As ERejectionReasonEntity) x.Active).HasColumnName("Active").IsOptional().HasColumnType("bit")
    End Sub

End Class
End Namespace
