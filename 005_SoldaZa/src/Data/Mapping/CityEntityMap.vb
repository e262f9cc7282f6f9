' Maps CityEntity to the Cities table with CityId as the key and CityName capped at 50 characters,
' and configures the one-to-many link from a city to its subdivisions.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping

    Public Class CityEntityMap
        Inherits EntityTypeConfiguration(Of CityEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.CityId)

            ' Properties
            Me.Property(Function(t) t.CityName).
                HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("Cities")
            Me.Property(Function(t) t.CityId).HasColumnName("CityID")
            Me.Property(Function(t) t.CityName).HasColumnName("CityName")

            'City has many Subdivisions
            Me.HasMany(Function(model) model.Subdivisions).WithOptional().HasForeignKey(Function(reverse) reverse.CityId)

        End Sub

    End Class
End Namespace
