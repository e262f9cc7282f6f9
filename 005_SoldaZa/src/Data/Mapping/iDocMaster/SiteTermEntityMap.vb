' Maps SiteTermEntity onto the SiteTerms table with an identity key and four optional columns, so
' everything except the key may be NULL.
Option Infer On

Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Data.Entity
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
Public Class SiteTermEntityMap
    Inherits EntityTypeConfiguration(Of SiteTermEntity)

    Public Sub New()
        ' Table
        Me.ToTable("SiteTerms")

        ' Primary Key
        Me.HasKey(Function(t) t.Id)

        '' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.Type).HasColumnName("Type").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.CountyId).HasColumnName("CountyID").IsOptional().HasColumnType("int")
        ' No maximum length is configured for Terms, so EF applies no length check to it.
        Me.Property(Function(x) x.Terms).HasColumnName("Terms").IsOptional().HasColumnType("nvarchar")
        ' A SQL date column keeps no time of day, so only the date part of EffectiveDate survives
        ' a save.
        Me.Property(Function(x) x.EffectiveDate).HasColumnName("EffectiveDate").IsOptional().HasColumnType("date")
    End Sub
End Class
End Namespace
