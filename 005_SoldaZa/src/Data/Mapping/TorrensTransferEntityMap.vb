' Maps TorrensTransferEntity onto the TorrensTransfers table for Entity Framework, naming each
' column and setting its SQL type and size. TransferID is the database-generated key and the only
' required column; the from and to IDs, date, certificate number, book and page all accept NULL.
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
Public Class TorrensTransferEntityMap
    Inherits EntityTypeConfiguration(Of TorrensTransferEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataEntity Or ExcludeFromCodeCoverageReasons.ConfigurationFile)>
    Public Sub New()
        ToTable("TorrensTransfers")
        HasKey(Function(x As TorrensTransferEntity) x.TransferId)
        ' Identity: the database assigns TransferID on insert and Entity Framework copies it back
        ' onto the entity after saving.
        [Property](Function(x As TorrensTransferEntity) x.TransferId).HasColumnName("TransferID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        [Property](Function(x As TorrensTransferEntity) x.TransferFromId).HasColumnName("TransferFromID").IsOptional().HasColumnType("int")
        [Property](Function(x As TorrensTransferEntity) x.TransferToId).HasColumnName("TransferToID").IsOptional().HasColumnType("int")
        [Property](Function(x As TorrensTransferEntity) x.TransferredFromCertificateNumber).HasColumnName("TransferredFromCertificateNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
        ' SQL datetime cannot hold DateTime.MinValue, so an unset non-null date fails on save.
        [Property](Function(x As TorrensTransferEntity) x.TransferDate).HasColumnName("TransferDate").IsOptional().HasColumnType("datetime")
        ' Book and page are varchar rather than int, so values with letters or leading zeros are
        ' kept as entered, e.g. page "007" stays "007".
        [Property](Function(x As TorrensTransferEntity) x.TransferredFromBook).HasColumnName("TransferredFromBook").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
        [Property](Function(x As TorrensTransferEntity) x.TransferredFromPage).HasColumnName("TransferredFromPage").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
    End Sub

End Class
End Namespace
