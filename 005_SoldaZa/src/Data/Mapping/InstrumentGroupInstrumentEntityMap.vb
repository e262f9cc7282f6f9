' Maps the rows that pair an instrument group with an instrument onto InstrumentGroupInstruments.
' Each row has its own ID key rather than a composite of the two foreign keys.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class InstrumentGroupInstrumentEntityMap
        Inherits EntityTypeConfiguration(Of InstrumentGroupInstrumentEntity)
        <ExcludeFromCodeCoverage()>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.InstrumentGroupInstrumentId)


            ' Table & Column Mappings
            Me.ToTable("InstrumentGroupInstruments")
            Me.Property(Function(t) t.InstrumentGroupInstrumentId).HasColumnName("ID")
            ' InstrumentId is the foreign key behind InstrumentEntityMap's InstrumentGroups
            ' collection, while these maps configure no relationship for InstrumentGroupId.
            Me.Property(Function(t) t.InstrumentGroupId).HasColumnName("InstrumentGroupID")
            Me.Property(Function(t) t.InstrumentId).HasColumnName("InstrumentID")


        End Sub
    End Class
End Namespace
