Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
Public Class SubscriptionProductEntityMap
    Inherits EntityTypeConfiguration(Of SubscriptionProductEntity)

    ''' <summary>
    ''' Maps SubscriptionProductEntity onto SubscriptionProducts. Only the identity key is mapped: no other column of it is read
    ''' or written here.
    ''' </summary>
    Public Sub New()
        ' Table
        Me.ToTable("SubscriptionProducts")

        ' Primary Key
        Me.HasKey(Function(t) t.Id)

        '' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
    End Sub
End Class
End Namespace
