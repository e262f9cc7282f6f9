' Maps document parties to the Parties table. The key is an identity PartyID. Every other column
' is optional: document id, party type, name, sort order and a postal address. Several property
' names differ from their column names.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration

Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities.iDocCounty

Namespace Data.Mapping.iDocCounty
    Public Class PartyEntityMap
        Inherits EntityTypeConfiguration(Of PartyEntity)

        Sub New()
            ' Table & Column Mappings
            Me.ToTable("Parties")

            ' Primary Key
            Me.HasKey(Function(x) x.PartyId)

            ' Properties
            Me.Property(Function(x) x.PartyId).HasColumnName("PartyID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' DocID links a party to a document only by value; this map configures no
            ' relationship. Parties without a document id are allowed.
            Me.Property(Function(x) x.DocumentId).HasColumnName("DocID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.PartyType).HasColumnName("PartyType").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.PartyName).HasColumnName("PartyName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(70)
            ' SortOrder is only stored here; any ordering by it must be applied in the query.
            Me.Property(Function(x) x.SortOrder).HasColumnName("SortOrder").IsOptional().HasColumnType("int")
            ' AddressLine1 and AddressLine2 map to the shorter column names "Address1" and
            ' "Address2".
            Me.Property(Function(x) x.AddressLine1).HasColumnName("Address1").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.AddressLine2).HasColumnName("Address2").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.City).HasColumnName("City").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.State).HasColumnName("State").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(2)
            ' Ten characters fits "12345-6789", unlike the five-character Zip column in ZipCodes.
            Me.Property(Function(x) x.ZipCode).HasColumnName("Zip").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)

        End Sub

    End Class
End Namespace
