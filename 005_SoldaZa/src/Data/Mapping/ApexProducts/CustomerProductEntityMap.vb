' Maps CustomerProductEntity onto the CustomerProducts table. Each row pairs a customer ID with a
' product ID and has an identity key of its own. No relationships are declared here, so to Entity
' Framework the two IDs and the two optional version IDs are plain integer columns.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.ApexProducts
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums

Namespace Data.Mapping.ApexProducts
    Public Class CustomerProductEntityMap
        Inherits EntityTypeConfiguration(Of CustomerProductEntity)

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.TODO)>
        Public Sub New()

            ' Properties
            ToTable("CustomerProducts")
            ' ID is store-generated: Entity Framework omits it on insert and fills it from the
            ' database afterwards.
            HasKey(Of Integer)(Function(x) x.Id)

            ' Columns

            [Property](Function(x) x.Id) _
                .HasColumnName("ID") _
                .IsRequired _
                .HasColumnType("int") _
                .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)

            ' CustomerID and ProductID are required, so a row cannot be saved without both.
            [Property](Function(x) x.CustomerId) _
                .HasColumnName("CustomerID") _
                .IsRequired _
                .HasColumnType("int")

            [Property](Function(x) x.ProductId) _
                .HasColumnName("ProductID") _
                .IsRequired _
                .HasColumnType("int")

            ' CurrentVersionID and ActualVersionId are both optional, so either may be null. The
            ' second column keeps the property's casing.
            [Property](Function(x) x.CurrentVersionId) _
                .HasColumnName("CurrentVersionID") _
                .IsOptional _
                .HasColumnType("int")

            [Property](Function(x) x.UpdatedBy) _
                .HasColumnName("UpdatedBy") _
                .IsUnicode _
                .HasColumnType("varchar") _
                .HasMaxLength(50) _
                .IsOptional

            [Property](Function(x) x.ActualVersionId) _
            .HasColumnName("ActualVersionId") _
            .IsOptional _
            .HasColumnType("int")

        End Sub
    End Class
End Namespace
