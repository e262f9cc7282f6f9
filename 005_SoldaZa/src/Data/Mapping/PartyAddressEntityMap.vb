Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities

Namespace Data.Mapping
    ''' <summary>
    ''' Fluent Entity Framework configuration for PartyAddressEntity, stored one row per party with
    ''' PartyId as the key.
    ''' </summary>
    Public Class PartyAddressEntityMap
        Inherits EntityTypeConfiguration(Of PartyAddressEntity)
        <ExcludeFromCodeCoverage()>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.PartyId)

            ' Properties
            Me.Property(Function(t) t.PartyId).HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
            ' Each length limit is checked by Entity Framework validation on save, so longer
            ' strings fail there rather than being truncated.
            Me.Property(Function(t) t.AddressLine1).HasMaxLength(50)
            Me.Property(Function(t) t.AddressLine2).HasMaxLength(50)
            Me.Property(Function(t) t.City).HasMaxLength(50)
            ' Only two characters fit, such as a two-letter state code.
            Me.Property(Function(t) t.State).HasMaxLength(2)
            ' Ten characters fit a ZIP+4 code with its hyphen, e.g. 12345-6789.
            Me.Property(Function(t) t.ZipCode).HasMaxLength(10)

            ' Table & Column Mappings
            Me.ToTable("PartyAddresses")
            ' Column names must match the existing table. Property names can change freely, but
            ' editing these strings remaps the columns.
            Me.Property(Function(t) t.PartyId).HasColumnName("PartyID")
            Me.Property(Function(t) t.AddressLine1).HasColumnName("Address1")
            Me.Property(Function(t) t.AddressLine2).HasColumnName("Address2")
            Me.Property(Function(t) t.City).HasColumnName("City")
            Me.Property(Function(t) t.State).HasColumnName("State")
            Me.Property(Function(t) t.ZipCode).HasColumnName("Zip")
        End Sub
    End Class
End Namespace
