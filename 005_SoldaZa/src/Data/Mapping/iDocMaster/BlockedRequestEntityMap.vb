' Maps BlockedRequestEntity onto the BlockedRequests table. Each row records a user, county and
' document ID, together with a file name, an optional user name and a date. All of them are
' required except UserName.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster

    Public Class BlockedRequestEntityMap
        Inherits EntityTypeConfiguration(Of BlockedRequestEntity)


        ''' <summary>
        ''' Configure the Entity Framework Code First mapping for Blocked Request Entity
        ''' </summary>
        Public Sub New()

            ' Table & Column Mappings
            ToTable("BlockedRequests")
            HasKey(Function(x) x.Id)

            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.UserId).HasColumnName("UserID").IsRequired.HasColumnType("int")
            Me.Property(Function(x) x.CountyId).HasColumnName("CountyID").IsRequired.HasColumnType("int")
            Me.Property(Function(x) x.DocId).HasColumnName("DocID").IsRequired.HasColumnType("int")
            ' FileName is required and limited to 200 non-Unicode characters; longer values fail
            ' validation on save.
            Me.Property(Function(x) x.FileName).HasColumnName("FileName").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(200)
            Me.Property(Function(x) x.UserName).HasColumnName("UserName").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            ' The column type is date rather than datetime, so any time part of DateStamp is lost
            ' when it is stored.
            Me.Property(Function(x) x.DateStamp).HasColumnName("DateStamp").IsRequired.HasColumnType("date")
        End Sub

    End Class

End Namespace
