' Maps KeyEntity to the Keys table, whose primary key is a string the caller supplies rather than
' a generated number.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities.iDocCounty
Namespace Data.Mapping.iDocCounty

    Public Class KeyEntityMap
        Inherits EntityTypeConfiguration(Of KeyEntity)

        Public Sub New()
            Me.ToTable("Keys")
            ' Because KeyID uses DatabaseGeneratedOption.None, code must set a unique value of up
            ' to 30 characters before saving, and a duplicate makes the insert fail.
            Me.HasKey(Function(x) x.KeyId)

            'Table attributes
            Me.Property(Function(x) x.KeyId).HasColumnName("KeyID").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30).HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
            Me.Property(Function(x) x.KeyName).HasColumnName("KeyName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(4096)
        End Sub
    End Class
End Namespace
