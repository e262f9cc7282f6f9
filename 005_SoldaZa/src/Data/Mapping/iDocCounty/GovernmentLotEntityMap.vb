' Maps GovernmentLotEntity to the GovernmentLots table and binds the Id property to the uppercase
' ID column as an identity key. The township, range, section and lot parts are optional
' non-Unicode varchar columns with tight length limits.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities.iDocCounty
Namespace Data.Mapping.iDocCounty

    Public Class GovernmentLotEntityMap
        Inherits EntityTypeConfiguration(Of GovernmentLotEntity)

        Public Sub New()
            Me.ToTable("GovernmentLots")
            Me.HasKey(Function(x) x.Id)

            'Table attributes
            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.Township).HasColumnName("Township").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            Me.Property(Function(x) x.Range).HasColumnName("Range").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            ' Only two characters fit, so saving a longer Section value makes SQL Server reject
            ' the insert or update with a truncation error.
            Me.Property(Function(x) x.Section).HasColumnName("Section").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(2)
            Me.Property(Function(x) x.Lot).HasColumnName("Lot").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.LegalCompare).HasColumnName("LegalCompare").IsOptional().HasColumnType("bigint")
        End Sub
    End Class
End Namespace
