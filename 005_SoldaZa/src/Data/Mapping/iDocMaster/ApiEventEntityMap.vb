' Maps APIEventEntity onto the APIEvents table. Only ID and EventTime are required; every other
' column is optional. The text columns mix fixed-length char, varchar and nvarchar types.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster

    Public Class ApiEventEntityMap
        Inherits EntityTypeConfiguration(Of APIEventEntity)


        ''' <summary>
        ''' Configure the Entity Framework Code First mapping for API Event Entity
        ''' </summary>
        Public Sub New()

            ' Table & Column Mappings
            ToTable("APIEvents")
            HasKey(Function(x) x.Id)

            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            ' EventTime is the only required column besides the identity ID.
            Me.Property(Function(x) x.EventTime).HasColumnName("EventTime").IsRequired.HasColumnType("datetime")
            ' IsFixedLength with char(10) means the database pads shorter values with trailing
            ' spaces, so values read back may not equal what was written.
            Me.Property(Function(x) x.AccessKey).HasColumnName("AccessKey").IsOptional.IsFixedLength.IsUnicode(False).HasColumnType("char").HasMaxLength(10)
            Me.Property(Function(x) x.IpAddress).HasColumnName("IPAddress").IsOptional.IsFixedLength.IsUnicode(False).HasColumnType("char").HasMaxLength(15)
            ' QueryString is the only Unicode (nvarchar) text column in this table, limited to 512
            ' characters.
            Me.Property(Function(x) x.QueryString).HasColumnName("QueryString").IsOptional.HasColumnType("nvarchar").HasMaxLength(512)
            Me.Property(Function(x) x.UpdateTime).HasColumnName("UpdateTime").IsOptional.HasColumnType("datetime")
            Me.Property(Function(x) x.ApiUserId).HasColumnName("APIUserID").IsOptional.HasColumnType("int")
            ' CountyKey is variable-length varchar, so, unlike the char columns above, it is not
            ' padded.
            Me.Property(Function(x) x.CountyKey).HasColumnName("CountyKey").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(32)
        End Sub

    End Class

End Namespace
