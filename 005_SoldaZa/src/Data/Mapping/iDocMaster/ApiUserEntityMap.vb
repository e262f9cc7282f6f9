' Maps APIUserEntity onto the APIUsers table: an identity ID, a required username, optional entity
' and password text, and a required bit flag for search access.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster

    Public Class ApiUserEntityMap
        Inherits EntityTypeConfiguration(Of APIUserEntity)


        ''' <summary>
        ''' Configure the Entity Framework Code First mapping for API User Entity
        ''' </summary>
        Public Sub New()

            ' Table & Column Mappings
            ToTable("APIUsers")
            HasKey(Function(x) x.Id)

            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.Entity).HasColumnName("Entity").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(200)
            ' Username is required, non-Unicode and limited to 150 characters, while Entity above
            ' is optional and allows 200.
            Me.Property(Function(x) x.Username).HasColumnName("Username").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
            ' Password is optional varchar(50), so null can be saved.
            Me.Property(Function(x) x.Password).HasColumnName("Password").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' Mapped to bit, so the SearchApi property must be a Boolean for the mapping to
            ' validate.
            Me.Property(Function(x) x.SearchApi).HasColumnName("SearchAPI").IsRequired.HasColumnType("bit")
        End Sub

    End Class

End Namespace
