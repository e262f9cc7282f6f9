Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps DocumentClassEntity to the DocClasses table.
    ''' </summary>
    Public Class DocumentClassEntityMap
        Inherits EntityTypeConfiguration(Of DocumentClassEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ' The entity's property names differ from the column names, so queries use the entity
            ' names and this map supplies the columns.
            ToTable("DocClasses")
            HasKey(Function(x) x.DocumentClassId)

            ' An identity key: the database assigns it on insert, and the value is read back after
            ' the save.
            Me.Property(Function(x) x.DocumentClassId).HasColumnName("DocClassID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' DocID and ClassID are nullable ints, so a row may point at no document or no class.
            Me.Property(Function(x) x.DocumentId).HasColumnName("DocID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.ClassId).HasColumnName("ClassID").IsOptional().HasColumnType("int")
        End Sub

    End Class

End Namespace
