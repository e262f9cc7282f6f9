Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
Public Class UserRightEntityMap
    Inherits EntityTypeConfiguration(Of UserRightEntity)

    ''' <summary>
    ''' Maps UserRightEntity onto UserRights. Only the identity key is mapped: no other column of it is read
    ''' or written here.
    ''' </summary>
    Public Sub New()
        ' Table
        Me.ToTable("UserRights")

        ' Primary Key
        Me.HasKey(Function(t) t.Id)

        '' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
    End Sub
End Class
End Namespace
