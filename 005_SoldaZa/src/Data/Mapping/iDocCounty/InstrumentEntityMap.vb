' Maps InstrumentEntity to the Instruments table: an identity ID key plus optional Name and Group
' varchar columns.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities.iDocCounty
Namespace Data.Mapping.iDocCounty

    Public Class InstrumentEntityMap
        Inherits EntityTypeConfiguration(Of InstrumentEntity)

        Public Sub New()
            Me.ToTable("Instruments")
            Me.HasKey(Function(x) x.Id)

            'Table attributes
            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' Group is a reserved word in SQL, but EF's SQL Server provider brackets column names
            ' in the SQL it generates, so the name works as it stands.
            Me.Property(Function(x) x.Group).HasColumnName("Group").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
        End Sub
    End Class
End Namespace
