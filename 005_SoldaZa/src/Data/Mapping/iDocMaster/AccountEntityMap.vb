' Maps AccountEntity onto the Accounts table: an identity integer ID, a required name of up to 64
' non-Unicode characters, and an optional bigint profile ID.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster


Namespace Data.Mapping.iDocMaster

    Public Class AccountEntityMap
        Inherits EntityTypeConfiguration(Of AccountEntity)


        ''' <summary>
        ''' Configure the Entity Framework Code First mapping for Account Entity
        ''' </summary>
        Public Sub New()

            ' Table & Column Mappings
            ToTable("Accounts")
            ' The key property Id maps to the uppercase column "ID" below.
            HasKey(Function(x) x.Id)

            ' Column Mapping 
            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(64)
            ' Marked optional with a bigint type, so a null value is stored as NULL rather than
            ' rejected.
            Me.Property(Function(x) x.AuthorizeProfileId).HasColumnName("AuthorizeProfileID").IsOptional.HasColumnType("bigint")

        End Sub

    End Class

End Namespace
