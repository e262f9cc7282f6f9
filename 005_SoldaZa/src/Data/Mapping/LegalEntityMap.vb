Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps LegalEntity to the Legals table.
    ''' </summary>
    Public Class LegalEntityMap
        Inherits EntityTypeConfiguration(Of LegalEntity)

        ''' <summary>
        ''' Maps legal-description rows and links each one to an optional subdivision and city;
        ''' several properties are stored under shorter column names, so the column strings here,
        ''' not the property names, must match the table.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("Legals")
            HasKey(Function(x) x.LegalId)

            Me.Property(Function(x) x.LegalId).HasColumnName("LegalID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' DocumentId maps to DocID and SortOrder to Sort; queries written against the entity
            ' are translated through these names.
            Me.Property(Function(x) x.DocumentId).HasColumnName("DocID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.SortOrder).HasColumnName("Sort").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.Lot).HasColumnName("Lot").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.Block).HasColumnName("Block").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.SubdivisionId).HasColumnName("SubdivisionID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.CityId).HasColumnName("CityID").IsOptional().HasColumnType("int")
            ' Township, Range and Section use the Twp, Rge and Sec columns, each holding up to 10
            ' characters.
            Me.Property(Function(x) x.Township).HasColumnName("Twp").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            Me.Property(Function(x) x.Range).HasColumnName("Rge").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            Me.Property(Function(x) x.Section).HasColumnName("Sec").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            Me.Property(Function(x) x.SurveyName).HasColumnName("SurveyName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' Custom1 to Custom3 are three separate 20-character columns with no other rules in
            ' this map.
            Me.Property(Function(x) x.Custom1).HasColumnName("Custom1").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.Custom2).HasColumnName("Custom2").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.Custom3).HasColumnName("Custom3").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            ' Notes has no length set, while Legal allows up to 1024 characters and LegalCompare
            ' up to 255.
            Me.Property(Function(x) x.Notes).HasColumnName("Notes").IsOptional().IsUnicode(False).HasColumnType("varchar")
            Me.Property(Function(x) x.Legal).HasColumnName("Legal").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(1024)
            Me.Property(Function(x) x.AbstractNumber).HasColumnName("AbstractNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.LegalCompare).HasColumnName("LegalCompare").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(255)

            ' Optional many-to-one link: a null SubdivisionId means no subdivision. WithMany()
            ' with no argument adds no collection on the subdivision side, and naming the existing
            ' SubdivisionId as the foreign key keeps EF from adding a key column of its own.
            Me.HasOptional(Function(x) x.SubdivisionEntity).WithMany().HasForeignKey(Function(x) x.SubdivisionId)
            ' Same pattern for the city, through CityId.
            Me.HasOptional(Function(x) x.CityEntity).WithMany().HasForeignKey(Function(x) x.CityId)
        End Sub

    End Class

End Namespace
