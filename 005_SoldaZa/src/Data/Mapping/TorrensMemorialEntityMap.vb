' Maps TorrensMemorialEntity onto the TorrensMemorials table for Entity Framework, giving each
' property its column name, SQL type, nullability and size. MemorialID is the database-generated
' key, CertificateID and DocumentID are the other required columns, and every remaining column
' accepts NULL.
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
Public Class TorrensMemorialEntityMap
    Inherits EntityTypeConfiguration(Of TorrensMemorialEntity)

    ''' <summary>
    ''' Or combines the two exclusion reasons into one value.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataEntity Or ExcludeFromCodeCoverageReasons.ConfigurationFile)>
    Public Sub New()
        ToTable("TorrensMemorials")
        HasKey(Function(x As TorrensMemorialEntity) x.MemorialId)
        ' Identity means the database assigns MemorialID on insert and Entity Framework reads it
        ' back after saving, so a value set beforehand is not stored.
        [Property](Function(x As TorrensMemorialEntity) x.MemorialId).HasColumnName("MemorialID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        [Property](Function(x As TorrensMemorialEntity) x.CertificateId).HasColumnName("CertificateID").IsRequired().HasColumnType("int")
        [Property](Function(x As TorrensMemorialEntity) x.DocumentId).HasColumnName("DocumentID").IsRequired().HasColumnType("int")
        ' Non-Unicode varchar stores single-byte text, so characters outside the database code
        ' page may not survive.
        [Property](Function(x As TorrensMemorialEntity) x.DocumentNumber).HasColumnName("DocumentNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        [Property](Function(x As TorrensMemorialEntity) x.InstrumentType).HasColumnName("InstrumentType").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        ' SQL datetime has a narrower range than .NET DateTime, so DateTime.MinValue cannot be
        ' saved.
        [Property](Function(x As TorrensMemorialEntity) x.RecordDateTime).HasColumnName("RecordDateTime").IsOptional().HasColumnType("datetime")
        [Property](Function(x As TorrensMemorialEntity) x.DocumentDate).HasColumnName("DocumentDate").IsOptional().HasColumnType("datetime")
        ' Precision 18, scale 2 allows 16 digits before the point and 2 after, e.g. 1234.5 is held
        ' as 1234.50.
        [Property](Function(x As TorrensMemorialEntity) x.Consideration).HasColumnName("Consideration").IsOptional().HasColumnType("decimal").HasPrecision(18, 2)
        ' Legacy non-Unicode text type; the Integer.MaxValue length sets no practical limit.
        [Property](Function(x As TorrensMemorialEntity) x.RunningFavor).HasColumnName("RunningFavor").IsOptional().IsUnicode(False).HasColumnType("text").HasMaxLength(Integer.MaxValue)
        [Property](Function(x As TorrensMemorialEntity) x.Signature).HasColumnName("Signature").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
        [Property](Function(x As TorrensMemorialEntity) x.SortOrder).HasColumnName("SortOrder").IsOptional().HasColumnType("int")
        [Property](Function(x As TorrensMemorialEntity) x.Notes).HasColumnName("Notes").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
    End Sub

End Class
End Namespace
