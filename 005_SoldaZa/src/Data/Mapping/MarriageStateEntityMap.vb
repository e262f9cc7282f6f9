' Maps state entries to the MarriageStates table, keyed by MarriageStateID.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

  Public Class MarriageStateEntityMap
    Inherits EntityTypeConfiguration(Of MarriageStateEntity)

    <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
    Public Sub New()

      'Primary Key
      Me.HasKey(Function(t) t.MarriageStateID)

      'Properties
      Me.Property(Function(t) t.StateAbbreviation).IsRequired().IsFixedLength().HasMaxLength(2)
      Me.ToTable("MarriageStates")

      'Table & Column Mappings
      Me.Property(Function(t) t.MarriageStateID).HasColumnName("MarriageStateID")
      ' The abbreviation column is required, fixed-length and two characters wide. A one-letter
      ' value is stored padded to two characters, and a three-letter value fails validation on
      ' save.
      Me.Property(Function(t) t.StateAbbreviation).HasColumnName("StateAbbreviation")

    End Sub

  End Class

End Namespace
