' Maps two related tables for Entity Framework: ApexCustomerTypeEntityMap configures the
' CustomerTypes lookup and ApexCustomerEntityMap configures Customers. Each customer row carries a
' required CustomerTypeId that must point at a lookup row. Customers has an identity key, short
' optional varchar fields, several optional datetime stamps and a bigint Population column. The
' relationship is declared only from the customer side, so a customer type exposes no collection
' of its customers.
Imports DocuProCommon.Entities.ApexProducts
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping.ApexProducts
    ''' <summary>
    ''' Configuration for the customer type lookup, which the customer map below relies on for its
    ''' required CustomerType navigation.
    ''' </summary>
    Public Class ApexCustomerTypeEntityMap
        Inherits EntityTypeConfiguration(Of ApexCustomerTypeEntity)

        Public Sub New()

            ' Properties
            ToTable("CustomerTypes")
            ' No generated option is set for CustomerTypeID, so whether it is store-generated is
            ' left to the model builder's key conventions.
            HasKey(Function(x) x.CustomerTypeID)

            ' Columns

            [Property](Function(x) x.CustomerTypeID) _
                .HasColumnName("CustomerTypeID") _
                .IsRequired _
                .HasColumnType("int")


            [Property](Function(x) x.Description) _
                .HasColumnName("Description") _
                .IsRequired _
                .IsUnicode(False) _
                .HasColumnType("varchar") _
                .HasMaxLength(50)

        End Sub
    End Class

    ''' <summary>
    ''' Configuration for the Customers table. Every column except the key and CustomerTypeId is
    ''' marked optional, so those other members may be saved as null.
    ''' </summary>
    Public Class ApexCustomerEntityMap
        Inherits EntityTypeConfiguration(Of ApexCustomerEntity)

        Public Sub New()

            ' Properties
            ToTable("Customers")
            ' CustomerId is an identity column: Entity Framework leaves it out of inserts and
            ' fills it from the database afterwards.
            HasKey(Function(x) x.CustomerId)

            ' Columns

            [Property](Function(x) x.CustomerId) _
                .HasColumnName("CustomerID") _
                .IsRequired _
                .HasColumnType("int") _
                .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)

            ' The text columns are non-Unicode varchar with tight limits. For example,
            ' CustomerState allows 2 characters and HardwareKey 8, so longer values fail
            ' validation on save.
            [Property](Function(x) x.CustomerName) _
                .HasColumnName("CustomerName") _
                .IsOptional _
                .IsUnicode(False) _
                .HasColumnType("varchar") _
                .HasMaxLength(50)

            [Property](Function(x) x.CustomerState) _
                .HasColumnName("CustomerState") _
                .IsOptional _
                .IsUnicode(False) _
                .HasColumnType("varchar") _
                .HasMaxLength(2)

            [Property](Function(x) x.CustomerKey) _
                .HasColumnName("CustomerKey") _
                .IsOptional _
                .IsUnicode(False) _
                .HasColumnType("varchar") _
                .HasMaxLength(10)

            [Property](Function(x) x.HardwareKey) _
                .HasColumnName("HardwareKey") _
                .IsOptional _
                .IsUnicode(False) _
                .HasColumnType("varchar") _
                .HasMaxLength(8)

            [Property](Function(x) x.UpdatePath) _
                .HasColumnName("UpdatePath") _
                .IsOptional _
                .IsUnicode(False) _
                .HasColumnType("varchar") _
                .HasMaxLength(512)

            [Property](Function(x) x.FtpInstallFolder) _
                .HasColumnName("FTPInstallFolder") _
                .IsOptional _
                .IsUnicode(False) _
                .HasColumnType("varchar") _
                .HasMaxLength(50)

            ' Each datetime stamp from here on is optional, so a customer row may lack any of
            ' them.
            [Property](Function(x) x.LastKeyRequest) _
                .HasColumnName("LastKeyRequest") _
                .IsOptional _
                .HasColumnType("datetime")

            [Property](Function(x) x.LastNewsRequest) _
                .HasColumnName("LastNewsRequest") _
                .IsOptional _
                .HasColumnType("datetime")

            ' iDocURL has no maximum length set, so Entity Framework applies no length check to it
            ' on save. The column name's casing also differs from the property's.
            [Property](Function(x) x.IDocUrl) _
                .HasColumnName("iDocURL") _
                .IsOptional _
                .IsUnicode(False) _
                .HasColumnType("varchar")

            ' CustomerTypeId is required and serves as the foreign key wired up at the end of this
            ' constructor, so each customer must reference a customer type row.
            [Property](Function(x) x.CustomerTypeId) _
                .HasColumnName("CustomerTypeID") _
                .IsRequired _
                .HasColumnType("int")

            [Property](Function(x) x.LastGetStatsQueriesRequest) _
                .HasColumnName("LastGetStatsQueriesRequest") _
                .IsOptional _
                .HasColumnType("datetime")

            [Property](Function(x) x.LastSetStatsRequest) _
                .HasColumnName("LastSetStatsRequest") _
                .IsOptional _
                .HasColumnType("datetime")

            [Property](Function(x) x.InstallDate) _
                .HasColumnName("InstallDate") _
                .IsOptional _
                .HasColumnType("datetime")

            ' Population is stored as bigint, the only 64-bit integer column in this map.
            [Property](Function(x) x.Population) _
                .HasColumnName("Population") _
                .IsOptional _
                .HasColumnType("bigint")

            [Property](Function(x) x.DocuproVersion) _
                .HasColumnName("DocuproVersion") _
                .IsOptional _
                .HasColumnType("varchar") _
                .HasMaxLength(50)

            [Property](Function(x) x.UpdateDate) _
                .HasColumnName("UpdateDate") _
                .IsOptional _
                .HasColumnType("datetime")

            ' Declares a required many-to-one link from customer to customer type, using
            ' CustomerTypeId as the foreign key. WithMany is called without an argument, so the
            ' type entity needs no collection property pointing back at customers.
            HasRequired(Of ApexCustomerTypeEntity)(Function(model) model.CustomerType).
                WithMany().HasForeignKey(Function(parent) parent.CustomerTypeId)
        End Sub
    End Class
End Namespace
