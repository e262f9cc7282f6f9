' Maps subdivisions onto the Subdivisions table for Entity Framework 6, keyed by SubdivisionId.
' The constructor sets length limits on the text properties, then the table and column names. Name
' and Code are stored as SubdivisionName and SubCode, and the Id properties map to columns ending
' in ID.
Imports System.Diagnostics.CodeAnalysis
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

    Public Class SubdivisionEntityMap
        Inherits EntityTypeConfiguration(Of SubdivisionEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.SubdivisionId)

            ' Properties
            Me.Property(Function(t) t.Name).HasMaxLength(70)

            Me.Property(Function(t) t.Code).HasMaxLength(10)

            Me.Property(Function(t) t.Twp).HasMaxLength(5)

            Me.Property(Function(t) t.Rge).HasMaxLength(5)

            ' Twp and Rge allow 5 characters but Sec allows only 2. A Sec value of "123" fails EF
            ' validation on save rather than being cut short.
            Me.Property(Function(t) t.Sec).HasMaxLength(2)

            Me.Property(Function(t) t.Description).HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("Subdivisions")
            Me.Property(Function(t) t.SubdivisionId).HasColumnName("SubdivisionID")
            Me.Property(Function(t) t.CityId).HasColumnName("CityID")
            Me.Property(Function(t) t.Name).HasColumnName("SubdivisionName")
            Me.Property(Function(t) t.Code).HasColumnName("SubCode")
            Me.Property(Function(t) t.Twp).HasColumnName("Twp")
            Me.Property(Function(t) t.Rge).HasColumnName("Rge")
            Me.Property(Function(t) t.Sec).HasColumnName("Sec")
            Me.Property(Function(t) t.Condo).HasColumnName("Condo")
            Me.Property(Function(t) t.JurisdictionId).HasColumnName("JurisdictionID")
            Me.Property(Function(t) t.Description).HasColumnName("Description")
            ' No length limit is set for Notes, so EF does not check its size before saving.
            Me.Property(Function(t) t.Notes).HasColumnName("Notes")
        End Sub

    End Class
End Namespace
