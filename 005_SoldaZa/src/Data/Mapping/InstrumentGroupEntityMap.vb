' Maps InstrumentGroupEntity onto the InstrumentGroups table, with its key and two length-capped
' text columns.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class InstrumentGroupEntityMap
        Inherits EntityTypeConfiguration(Of InstrumentGroupEntity)
        <ExcludeFromCodeCoverage()>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.InstrumentGroupId)

            ' Properties
            Me.Property(Function(t) t.Name).HasMaxLength(150)
            Me.Property(Function(t) t.Description).HasMaxLength(250)

            ' Table & Column Mappings
            Me.ToTable("InstrumentGroups")
            ' The key column is plain ID rather than InstrumentGroupID, so raw SQL against this
            ' table must use ID. The join rows refer to it through their own InstrumentGroupID
            ' column.
            Me.Property(Function(t) t.InstrumentGroupId).HasColumnName("ID")
            Me.Property(Function(t) t.Name).HasColumnName("Name")
            Me.Property(Function(t) t.Description).HasColumnName("Description")


        End Sub
    End Class
End Namespace
